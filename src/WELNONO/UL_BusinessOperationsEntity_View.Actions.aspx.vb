' Runs the toolbar and menu actions of this page. Most action routines share one pattern: call a
' worker function, and on any result other than "-1" show the message page for the ToolTxt code;
' on "-1" reload fields with FnRetriveFromDs, put the action code in front of HdnDynTlBrChange,
' and set the ViewState flags ClrKeyFlds and ClrNonKeyFlds that ProcClearAction reads later. The
' hidden field HdnPageQryStrVal holds a pipe-separated string of menu ID, screen ID, menu path and
' access rights, which FnRetPageHdnVal reads by positions 1 to 4. The screen ID prefixes the
' Session keys that hold the entity collection and the field dataset, so they can be picked up
' after a redirect. Client-side effects are startup scripts registered under fixed keys.
Imports System.Xml

Namespace WELNONO
Partial Public Class UL_BusinessOperationsEntity_View
    Inherits System.Web.UI.Page


#Region "MainPages"

#Region "Button Procedures"
    ''' <summary>
    ''' Finds the menu entry to return to through ObjOmMgr, builds its URL, and registers a script
    ''' that passes that URL to FnLinkUp.
    ''' </summary>
    Private Sub ProcBtnClose()
        Dim dsTmp As New DataSet
        Dim drTmp As DataRow
        Try
            ' The first argument joins screen ID, user ID and the current time of day, so it
            ' differs from call to call.
            dsTmp = ObjOmMgr.FnGetTopMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Session("evUsrId") + Now.TimeOfDay.ToString, FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), CStr(Session("evUsrId")), CStr(Session("evJobRole")))
            ' Only the first row of the first returned table is used.
            If dsTmp.Tables.Count > 0 Then
                drTmp = dsTmp.Tables(0).Rows(0)
                ' The current value is saved because the hidden field is reused as a parse buffer
                ' below, so that FnRetPageHdnVal can read the fetched row by position; it is
                ' restored afterwards.
                Dim pgStr As String = HdnPageQryStrVal.Value
                ' Rebuilt in the same MId|ScrId|MenuPath|AccessRights order that positions 1 to 4
                ' of FnRetPageHdnVal expect.
                HdnPageQryStrVal.Value = FnChkDBNull(drTmp("MId"), "String").Trim() + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(drTmp("ScrId"), "String").Trim() + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(drTmp("MenuPath"), "String").Trim() + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(drTmp("AccessRights"), "String").Trim()

                Dim strMenuPkg As String = FnChkDBNull(drTmp("link"), "String").Trim()
                Dim strMenuType As String = FnChkDBNull(drTmp("MnuType"), "String").Trim()
                Dim strPgName As String
                ' Menu type "M" uses the link unchanged; any other type gets ACR, MID, SCR and MPT
                ' appended. Example: link "X.aspx", rights "A", menu "10", screen "20", path
                ' "Main/Sub" gives "X.aspx?ACR=A&MID=10&SCR=20&MPT=Main%2fSub", where only the
                ' path is URL-encoded.
                If strMenuType = "M" Then
                    strPgName = strMenuPkg
                Else
                    strPgName = strMenuPkg & "?ACR=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) & "&MID=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) & "&SCR=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "&MPT=" & System.Web.HttpUtility.UrlEncode(FnRetPageHdnVal(HdnPageQryStrVal.Value, 3))
                End If
                ' Puts back the page's own values so the rest of the request still sees this
                ' screen's IDs.
                HdnPageQryStrVal.Value = pgStr

                drTmp = Nothing
                ' JavaScriptStringEncode escapes quotes so the URL fits inside the single-quoted
                ' literal; the closing tag is split into two strings.
                Dim strScript As String = "<SCRIPT language='javascript'>FnLinkUp('" & System.Web.HttpUtility.JavaScriptStringEncode(strPgName) & "')<" & "/SCRIPT>"
                Page.RegisterStartupScript("CloseMenu", strScript)
            End If
            
        Catch
            Throw
        End Try
    End Sub

#End Region

#Region "User Procedures"
    ''' <summary>
    ''' Stores ColnEntVar in Session under screen ID + "EntColl", so each screen in a session keeps
    ''' its own collection; GetEntColFrmStorage reads the same key.
    ''' </summary>
    Private Sub AsgnEntColintoStorage()
        Try
            Dim strScrID As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Session(strScrID + "EntColl") Is Nothing Then
                Session.Add(strScrID + "EntColl", ColnEntVar)
            Else
                Session(strScrID + "EntColl") = ColnEntVar
            End If
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Restores the entity collection as a Collection array; if none is stored for this screen,
    ''' procInitEntVar starts a fresh one.
    ''' </summary>
    Private Sub GetEntColFrmStorage()
        Try
            Dim strScrID As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Session(strScrID + "EntColl") IsNot Nothing Then
                ColnEntVar = CType(Session(strScrID + "EntColl"), Collection())
            Else
                procInitEntVar()
            End If
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Stores the field dataset under screen ID + "Dsflds"; GetDsfldsFrmSession reads the same key.
    ''' </summary>
    Private Sub AsgnDsfldsintoSession()
        Try
            Dim strScrID As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Session(strScrID + "Dsflds") Is Nothing Then
                Session.Add(strScrID + "Dsflds", dsFlds)
            Else
                Session(strScrID + "Dsflds") = dsFlds
            End If
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Leaves dsFlds unchanged when nothing is stored; unlike the entity collection, there is no
    ''' fallback initialisation.
    ''' </summary>
    Private Sub GetDsfldsFrmSession()
        Try
            Dim strScrID As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Session(strScrID + "Dsflds") IsNot Nothing Then
                dsFlds = CType(Session(strScrID + "Dsflds"), DataSet)
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Refreshes values from session and query string on each request.
    ''' </summary>
    Private Sub ProcRefreshSessions()
        Try
            ' The user's browser language wins; the default language in evBrDefLangId is the
            ' fallback.
            If Not IsNothing(Session("evUsrBrwLang")) Then
                strlang = Session("evUsrBrwLang")
            Else
                strlang = Session("evBrDefLangId")
            End If


            ' The business date comes from session, while the status panel shows the server's
            ' current date.
            tdBusDt.InnerText = Session("evBusnsDt")
            sbDatePnl.InnerText = Now.Date()

            FnRecModifyStatus(False)
            ' SCRTYP is the screen type that ProcMainPgOpenAction passes on in its redirect URL.
            StrScrType = Request.QueryString("SCRTYP")
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' This function assigns Values to the hidden controls like MenuID, Screen ID, path information etc
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ProcAsgnEntValues()
        Try
            ' Positions 1, 2 and 3 of the pipe-separated page string are menu ID, screen ID and
            ' menu path.
            HdnMenuID.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            HdnScreenID.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            tdMenuPath.InnerText = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            tdBankName.InnerText = Session("evBnkName") & "-" & Session("evBrName")
            LBLCmpName.Text = Session("evCmpName")
            tdPrdDesc.InnerText = Session("evPrdDesc")
            ' Shown as user ID followed by the job role in square brackets.
            sbUsrPnl.InnerText = Session("evUsrId") & "[" & Session("evJobRole") & "]"

        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Saves a draft; on success both clear flags are set, so the next ProcClearAction empties key
    ''' and non-key fields.
    ''' </summary>
    Private Sub ProcDraftAction()
        Dim intTmp1
        Try
            'Call Data Props to set the datafields
            intTmp1 = FnSaveValues()
            ' The result is an untyped variable compared with the string "-1", which this code
            ' treats as success; any other value shows the message page for the current toolbar
            ' code.
            If intTmp1 <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                'Calls OM to get fields related info and retreives the data from DS               
                FnRetriveFromDs()
                ' Prepends the toolbar code and "#" to the pending toolbar-change string, e.g. "F"
                ' and "X" give "F#X".
                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                Me.ViewState("ClrKeyFlds") = True
                Me.ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                ' "F" selects the success message for this action, and True marks it as a success.
                FnShowMsgPage("F", True)
            End If
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Loads history values and keeps all fields on screen, with both clear flags off.
    ''' </summary>
    Private Sub ProcGetHistoryAction()
        Dim intTmp3
        Try
            intTmp3 = FnGetHistoryValues()
            If intTmp3 <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                'Calls OM to get fields related info and retreives the data from DS
                FnRetriveFromDs()
                '-X- As per new security concept(REL04.2012.010-Security-Administration Concept V2.0.doc) "History" tab will be default open. Disable UnTick needed.
                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value

                Me.ViewState("ClrKeyFlds") = False
                Me.ViewState("ClrNonKeyFlds") = False
                ' Non-key fields are shown with the first argument False, unlike draft retrieval,
                ' which passes True.
                FnShowNonKeyFlds(False, True)
                FnEnableBtnCtls(True)
                SetFocus("txtGetIt")
            End If
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Same as history retrieval but shows non-key fields with True, True and sets no focus.
    ''' </summary>
    Private Sub ProcGetDraftAction()
        Dim intTmp4
        Try
            intTmp4 = FnGetDraftValues()
            If intTmp4 <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                'Calls OM to get fields related info and retreives the data from DS
                FnRetriveFromDs()
                '-X- As per new security concept(REL04.2012.010-Security-Administration Concept V2.0.doc) "History" tab will be default open. Disable UnTick needed.
                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                Me.ViewState("ClrKeyFlds") = False
                Me.ViewState("ClrNonKeyFlds") = False
                FnShowNonKeyFlds(True, True)
                FnEnableBtnCtls(True)

            End If
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Loads unauthorised values and also disables key and sub-key controls, leaving only the
    ''' buttons enabled.
    ''' </summary>
    Private Sub ProcGetUnauthorised()
        Dim intTmp5
        Try
            intTmp5 = FnGetUnauthorised()
            If intTmp5 <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                'Calls OM to get fields related info and retreives the data from DS
                FnRetriveFromDs()
                '-X- As per new security concept(REL04.2012.010-Security-Administration Concept V2.0.doc) "History" tab will be default open. Disable UnTick needed.
                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                Me.ViewState("ClrKeyFlds") = False
                Me.ViewState("ClrNonKeyFlds") = False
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
    ''' Uses the same FnSaveValues path as a draft save; only the message code "AP" differs.
    ''' </summary>
    Private Sub ProcApprovalAction()
        Dim intTmp8
        Try
            intTmp8 = FnSaveValues()
            If intTmp8 <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                'Calls OM to get fields related info and retreives the data from DS
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                Me.ViewState("ClrKeyFlds") = True
                Me.ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("AP", True)

            End If
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Save path as for approval, with message code "R".
    ''' </summary>
    Private Sub ProcRejectAction()
        Dim intTmp9
        Try
            intTmp9 = FnSaveValues()
            If intTmp9 <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                'Calls OM to get fields related info and retreives the data from DS
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                Me.ViewState("ClrKeyFlds") = True
                Me.ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("R", True)
            End If
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Save path as for approval, with message code "CN".
    ''' </summary>
    Private Sub ProcConfirmAction()
        Dim intTmp9
        Try
            intTmp9 = FnSaveValues()
            If intTmp9 <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                'Calls OM to get fields related info and retreives the data from DS
                FnRetriveFromDs()
                '-X- As per new security concept(REL04.2012.010-Security-Administration Concept V2.0.doc) "History" tab will be default open. Disable UnTick needed.
                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                Me.ViewState("ClrKeyFlds") = True
                Me.ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("CN", True)
            End If
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Leaves the fields, toolbar string and clear flags untouched; only the result message "E" is
    ''' shown.
    ''' </summary>
    Private Sub ProcExecuteAction()
        Dim intTmp9
        Try
            intTmp9 = FnExecuteValues()
            If intTmp9 <> "-1" Then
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
    ''' Prints by reading the report URL from the first TBLCONTROLDEF row of dsFlds, so dsFlds must
    ''' already be loaded for this screen.
    ''' </summary>
    Private Sub ProcPrintAction()
        Dim intTmp9
        Dim drTmp As DataRow
        Try
            intTmp9 = FnPrintValues()
            If intTmp9 <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                drTmp = dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                ProcGenerateRpt(drTmp("URL"))
                drTmp = Nothing
                FnFocusToFirstCtl()

            End If
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Reloads fields after delete but sets no clear flags, so ProcClearAction keeps whatever
    ''' earlier actions decided.
    ''' </summary>
    Private Sub ProcDeleteAction()
        Dim intTmp10
        Try
            intTmp10 = FnDeleteValues()
            If intTmp10 <> "-1" Then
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
    ''' <summary>
    ''' Resets the record status bar, the matching session column values and the ViewState action
    ''' state, then clears all controls and the dataset.
    ''' </summary>
    Private Sub ProcCancelAction()
        Try
            ' Parent-frame controls are cleared only when this page is not a child page.
            If Not IsChildPage Then
                FnClearParentFrmCtls()
                FnClearParentFrmKeyCtls()
            End If
            sbRecStatus.InnerText = ""
            sbRecModifiedStatus.InnerText = ""
            sbModifiedBy.InnerText = ""
            sbModifiedDate.InnerText = ""
            FnChangeColValues("evRecStatus", "", False)
            FnChangeColValues("evRecModifiedStatus", "", False)
            FnChangeColValues("evModifiedBy", "", False)
            FnChangeColValues("evModifiedDate", "", False)
            Xml2.Visible = False
            Me.ViewState("ClrKeyFlds") = True
            Me.ViewState("ClrNonKeyFlds") = True
            Me.ViewState("FocusToCtrl") = Nothing
            ' Drops the stored parent toolbar action for this screen's session key.
            Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + "PrntTlBarAXN") = Nothing
            Me.ViewState("OMTaskGroup") = Nothing
            FnChangeColValues("evTaskName", "", False) 'To clear OM control Value in session
            FnClearCtls()
            FnClearDataset()
            FnClearKeyCtls()
            FnShowNonKeyFlds(False, True)
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Clears fields according to the flags set by the action routines; the flags are compared with
    ''' True, so a missing flag clears nothing.
    ''' </summary>
    Private Sub ProcClearAction()
        Try
            If Me.ViewState("ClrKeyFlds") = True Then
                'Clear Key and Non Key fields
                FnClearKeyCtls()
                If Not IsChildPage Then
                    FnClearParentFrmKeyCtls()
                End If
                ' Focus helpers are skipped when a "focus" script is already registered in this
                ' request, for example by SetFocus("txtGetIt").
                If Not IsStartupScriptRegistered("focus") Then
                    FnFocusToFirstKCtl()
                End If
            End If
            If Me.ViewState("ClrNonKeyFlds") = True Then
                FnClearCtls()
                If Not IsChildPage Then
                    FnClearParentFrmCtls()
                End If
                If Not IsStartupScriptRegistered("focus") Then
                    FnFocusToFirstCtl()
                End If

            End If
            ' The dataset is cleared whatever the flags say.
            FnClearDataset()
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Loads a record for editing; the modified-status column decides the toolbar string.
    ''' </summary>
    Private Sub ProcEditAction()
        Dim intTmp6
        Dim strRecModStat As String
        Try
            intTmp6 = FnRetValues()
            If intTmp6 <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                'Calls OM to get fields related info and retreives the data from DS
                FnRetriveFromDs()
                strRecModStat = FnRtnColValue("evRecModifiedStatus")
                ' A record with modified status "Y" gets "D|Y:" after the "#", e.g. code "E" and
                ' prior "X" give "E#D|Y:X".
                If strRecModStat = "Y" Then
                    HdnDynTlBrChange.Value = ToolTxt.Value + "#D|Y:" + HdnDynTlBrChange.Value
                Else
                    HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                End If
                Me.ViewState("ClrKeyFlds") = False
                Me.ViewState("ClrNonKeyFlds") = False
                FnShowNonKeyFlds(True, True)
                FnEnableBtnCtls(True)
                ' When HDNDisableAll is "Y", input controls are disabled after the buttons are
                ' enabled, so only buttons stay active.
                If HDNDisableAll.Value = "Y" Then
                    FnEnableCtls(False)
                    FnEnableSubCtls(False)
                End If

            End If
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Prepares a new record, keeping the key fields and emptying the non-key fields.
    ''' </summary>
    Private Sub ProcAddAction()
        Dim intTmp7
        Try
            intTmp7 = FnRetValues()
            If intTmp7 <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                If Not IsChildPage Then
                    FnClearParentFrmCtls()
                End If
                ' Non-key controls are cleared before FnRetriveFromDs, so the values it sets are
                ' not wiped.
                FnClearCtls()
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                Me.ViewState("ClrKeyFlds") = False
                ' Only non-key fields are marked for clearing on the next ProcClearAction.
                Me.ViewState("ClrNonKeyFlds") = True


                FnShowNonKeyFlds(True, True)
                FnEnableBtnCtls(True)
            End If
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Opens StrOpenPageName with this page's menu, screen, path and access values in the query
    ''' string.
    ''' </summary>
    Private Sub ProcMainPgOpenAction()
        Try
            Dim strMenuId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            Dim strScreenId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            Dim strMenuPath As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            Dim strAccessright As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
            Dim strRetVal
            strRetVal = FnRetValues()
            ' On failure the context menu flag is set to "N" and nothing is stored or redirected.
            If strRetVal <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Me.ViewState("DoLdCMenu") = "N"
                Exit Sub
            End If
            ' Both stores must happen before the redirect so the target page can read them under
            ' the same screen ID.
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()
            Me.ViewState("DoLdCMenu") = "Y"
            If IsChildPage Then
                ' Redirect with False does not end the response; child pages add CHILD=YES.
                Response.Redirect(StrOpenPageName + "?ACR=" + strAccessright + "&MID=" + strMenuId + "&SCR=" + strScreenId + "&MPT=" + System.Web.HttpUtility.UrlEncode(strMenuPath) + "&SCRTYP=" + System.Web.HttpUtility.UrlEncode(StrScrType) + "&CHILD=YES", False)
            Else
                Response.Redirect(StrOpenPageName + "?ACR=" + strAccessright + "&MID=" + strMenuId + "&SCR=" + strScreenId + "&MPT=" + System.Web.HttpUtility.UrlEncode(strMenuPath) + "&SCRTYP=" + System.Web.HttpUtility.UrlEncode(StrScrType), False)
            End If
            Exit Sub
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Forces view mode ("V"), rebuilds the toolbar and shows the record with input controls
    ''' disabled.
    ''' </summary>
    Private Sub ProcViewPgOpenAction()
        Try
            ToolTxt.Value = "V"
            FnChangeToPreTBAction()
            FnRetriveFromDs()
            HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
            Me.ViewState("ClrKeyFlds") = False
            Me.ViewState("ClrNonKeyFlds") = False
            FnShowNonKeyFlds(True, False)
            FnEnableCtls(False)
            FnEnableSubCtls(False)
            FnEnableBtnCtls(True)
            SetFocus("txtGetIt")
        Catch
            Throw
        End Try
    End Sub
#End Region

#Region "TOOLBAR ACTION PROCEDURES"

    ''' <summary>
    ''' This Function change the toolbar from any other toolbar.
    ''' It register the TlBarActType function without parameter which handles all the toolbar action types
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub FnChangeToPreTBAction()
        Try
            Dim strUserScript As String
            Dim scrtyp As String
            ' Screen type comes from ViewState if set, otherwise "Y" when the page has a child
            ' page, otherwise "N"; it is mirrored into HdnScrType.
            If Me.ViewState("ScrType") <> Nothing Then
                scrtyp = Me.ViewState("ScrType")
            ElseIf blnHasChildPage Then
                scrtyp = "Y"
            Else
                scrtyp = "N"
            End If
            HdnScrType.Value = Trim(scrtyp)
            '**Reason for looking at Hidden control and fetching the value is that , In case of some special conditions where TlBarActType is called
            'Eg: textchange of accountno where account no validation is done in OMLookupsubs or CustomEntSubs -for this case the scrtyp is diff 
            '**
            strUserScript = "<SCRIPT language='javascript'>objTB.Build('" & Trim(scrtyp) & "');objTB.fnChangeTBBtn('" & Trim(scrtyp) & "');<" & "/SCRIPT>"
            ' The key "ChangeToPreTBAction" keeps this script to one registration per request.
            Page.RegisterStartupScript("ChangeToPreTBAction", strUserScript)
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Registers a script that focuses the element with ID ctrl only if it is not disabled; its key
    ''' "focus" is the one ProcClearAction checks.
    ''' </summary>
    Private Sub SetFocus(ByVal ctrl As String)
        Try
            Dim strScript As String
            strScript = "<SCRIPT language='javascript'>if (document.getElementById('" & ctrl & "').disabled == false){document.getElementById('" & ctrl & "').focus()};<" & "/SCRIPT>"
            Page.RegisterStartupScript("focus", strScript)
        Catch
            Throw
        End Try
    End Sub
#End Region

#Region "ORDER MANAGEMENT ENGINE PROCEDURES"
    ''' <summary>
    ''' Registers strTaskGroup as raw script; IsFromPB chooses the key "DefaultOMTask" instead of
    ''' "OMTask", so both can be registered in one request.
    ''' </summary>
    Private Sub ProcRegStartOMTask(ByVal strTaskGroup As String, Optional ByVal IsFromPB As Boolean = False)
        Dim strScript As String
        Try
            strScript = "<SCRIPT language='javascript'>" & strTaskGroup & "<" & "/SCRIPT>"
            If IsFromPB = False Then
                Page.RegisterStartupScript("OMTask", strScript)
            Else
                Page.RegisterStartupScript("DefaultOMTask", strScript)
            End If
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Blanks seven control-setting columns in every TBLOMTASK row of the dataset passed in,
    ''' keeping the rows themselves.
    ''' </summary>
    Private Sub ProcClearOMTaskDS(ByRef dsFlds As DataSet)
        Try
            Dim intTskRow As Integer
            Dim drTKTmp As DataRow
            For intTskRow = 0 To dsFlds.Tables("TBLOMTASK").Rows.Count - 1
                drTKTmp = dsFlds.Tables("TBLOMTASK").Rows(intTskRow)
                drTKTmp("CTLID") = ""
                drTKTmp("ENABLE") = ""
                drTKTmp("VISIBLE") = ""
                drTKTmp("READONLY") = ""
                drTKTmp("ROWHIDE") = ""
                drTKTmp("CLEARCTL") = ""
                drTKTmp("FOCUSTOCTRL") = ""
                drTKTmp = Nothing
            Next
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Copies caption values from DView into the XML document's PageCtlCaption nodes, matched by
    ''' control name.
    ''' </summary>
    Private Sub ProcAsgnCaptn(ByRef xmlDoc As XmlDocument, ByVal DView As DataView)
        Dim X As Integer
        Dim myvar As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
        Try
            Dim intNOTmp As XmlNodeList
            Dim xnTmp As XmlNode
            Dim strTmp As String
            For X = 0 To DView.Count - 1
                ' Drops the menu ID and one separator character from the front of the name, e.g.
                ' menu "101" and Name "101_txtAcct" give "txtAcct".
                strTmp = "DETAIL/Table[PageCtlName='" + Mid(DView(X).Item("Name"), myvar.Length + 2) + "']/PageCtlName"
                xnTmp = xmlDoc.SelectSingleNode(strTmp)
                ' Rows with no matching PageCtlName are skipped, and only the first PageCtlCaption
                ' node is set.
                If Not IsNothing(xnTmp) Then
                    intNOTmp = xnTmp.ParentNode.SelectNodes("PageCtlCaption")
                    If intNOTmp.Count > 0 Then
                        intNOTmp.Item(0).InnerText = DView(X).Item("Value")
                    End If
                End If
            Next
        Catch
            Throw
        End Try
    End Sub

#End Region

#End Region

End Class
End Namespace
