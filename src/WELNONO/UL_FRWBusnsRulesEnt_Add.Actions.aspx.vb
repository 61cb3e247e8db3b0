' Runs the toolbar actions of a business-rules entry page. Most Proc*Action routines share one
' pattern. Each calls a data routine and treats only the string "-1" as success; any other result
' passes the trimmed ToolTxt to FnShowMsgPage with False. On success the routine reloads controls
' from the dataset, puts the action code in front of HdnDynTlBrChange and sets the ClrKeyFlds and
' ClrNonKeyFlds ViewState flags, which ProcClearAction reads later. Client-side effects such as
' focus, toolbar rebuild, report window, task scripts and the child menu go out as startup scripts
' under fixed keys, so a second script under the same key in one request is ignored.
Imports OM_SysAdmin
Imports DAL_SysAdmin
Imports System.Xml
Namespace WELNONO
Partial Public Class UL_FRWBusnsRulesEnt_Add
    Inherits System.Web.UI.Page

#Region " Global Variables "


#End Region

#Region " Controls "

#End Region


    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' This procedure is Assigns session values to hidden variables
    ''' </summary>
    '''<remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Private Sub ProcAsgnEntValues()

        Try
            ' Positions 1 to 3 of the packed HdnPageQryStrVal value are read here.
            ' ProcMainPgOpenAction and ProcCancelAction read the same positions, and
            ' ProcMainPgOpenAction also reads position 4, so the layout must stay the same for all
            ' of them.
            HdnMenuID.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            HdnScreenID.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            tdMenuPath.InnerText = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)

            ' VB's & operator treats a missing session entry as an empty string, so this line does
            ' not fail. For example, only evBnkName set to "X" gives "X-".
            tdBankName.InnerText = Session("evBnkName") & "-" & Session("evBrName")
            LBLCmpName.Text = Session("evCmpName")
            tdPrdDesc.InnerText = Session("evPrdDesc")
            sbUsrPnl.InnerText = Session("evUsrId") & "[" & Session("evJobRole") & "]"

        Catch
            ' Rethrows the original exception unchanged, keeping its stack trace. Every routine in
            ' this file uses the same Catch/Throw shape.
            Throw
        End Try

    End Sub


    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''     This procedure is to process Draft action
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Private Sub ProcDraftAction()

        Try

            Dim IsCountExceeded As Object
            ' IsCountExceeded is an Object, so the "-1" test below is a late-bound comparison
            ' against whatever FnSaveValues returns.
            IsCountExceeded = FnSaveValues()

            ' Any result other than "-1" is treated as failure. The trimmed toolbar text goes to
            ' FnShowMsgPage with False, and controls and flags are left as they were.
            If IsCountExceeded <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                ' Puts the current action code and a "#" in front of the existing value. For
                ' example, toolbar text "A" and an existing "B" give "A#B".
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value

                ' Both flags True make the next ProcClearAction clear both the key and the non-key
                ' controls.
                ViewState("ClrKeyFlds") = True
                ViewState("ClrNonKeyFlds") = True
                ' HdnErrMsgTxt is set to "-1" before the success message code "F" is shown with
                ' True.
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("F", True)
            End If

        Catch
            Throw
        End Try

    End Sub


    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' This procedure is to process Get History action
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Private Sub ProcGetHistoryAction()

        Try

            Dim IsCountExceeded As Object
            ' Unlike Draft, a failure here returns early with Exit Sub instead of using an Else
            ' branch. The following steps run only on "-1".
            IsCountExceeded = FnGetHistoryValues()

            If IsCountExceeded <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            End If

            FnRetriveFromDs()
            HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
            ' Both flags False keep the loaded record on screen when ProcClearAction runs next.
            ViewState("ClrKeyFlds") = False
            ViewState("ClrNonKeyFlds") = False
            ' This passes False, True, while Get Draft and Edit pass True, True, so history is
            ' shown with different non-key field settings.
            FnShowNonKeyFlds(False, True)
            FnEnableBtnCtls(True)
            ' Registers the "focus" script key. ProcClearAction checks that key and skips its own
            ' focus calls once this has run in the same request.
            SetFocus("txtGetIt")

        Catch
            Throw
        End Try

    End Sub


    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' This procedure is to process Get from Draft action
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Private Sub ProcGetDraftAction()

        Try

            Dim IsCountExceeded As Object

            ' Same shape as Get History, but it calls FnShowNonKeyFlds with True, True and sets no
            ' focus.
            IsCountExceeded = FnGetDraftValues()

            If IsCountExceeded <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            End If

            FnRetriveFromDs()
            HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
            ViewState("ClrKeyFlds") = False
            ViewState("ClrNonKeyFlds") = False
            FnShowNonKeyFlds(True, True)
            FnEnableBtnCtls(True)


        Catch
            Throw
        End Try

    End Sub


    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' This procedure is to process Get from Unauthorised action
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Private Sub ProcGetUnauthorised()

        Try

            Dim IsCountExceeded As Object
            ' Failure returns early, as in the other Get routines.
            IsCountExceeded = FnGetUnauthorised()

            If IsCountExceeded <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            End If

            FnRetriveFromDs()
            HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value

            ViewState("ClrKeyFlds") = False
            ViewState("ClrNonKeyFlds") = False
            ' Key and sub-key controls are disabled while buttons stay enabled, so the loaded
            ' unauthorised record cannot have its keys changed.
            FnShowNonKeyFlds(False, False)
            FnEnableKeyCtls(False)
            FnEnableSubKeyCtls(False)
            FnEnableBtnCtls(True)
            SetFocus("txtGetIt")

        Catch
            Throw
        End Try

    End Sub   'ProcGetUnauthorised


    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' This procedure is to process Approve action
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Private Sub ProcApprovalAction()

        Try

            Dim IsCountExceeded As Object


            ' Uses the same save routine as Draft, Reject and Confirm. Only the success code
            ' passed to FnShowMsgPage differs ("AP" here, "F", "R" and "CN" in the others).
            IsCountExceeded = FnSaveValues()

            If IsCountExceeded <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                ViewState("ClrKeyFlds") = True
                ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("AP", True)
            End If

        Catch
            Throw
        End Try

    End Sub


    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' This procedure is to process Reject action 
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Private Sub ProcRejectAction()

        Try

            Dim IsCountExceeded As Object

            ' Same flow as Approve, with "R" as the success code.
            IsCountExceeded = FnSaveValues()
            If IsCountExceeded <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                ViewState("ClrKeyFlds") = True
                ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("R", True)
            End If


        Catch
            Throw
        End Try

    End Sub


    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' This procedure is to process Confirm Delete action
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Private Sub ProcConfirmAction()

        Try

            Dim IsCountExceeded As Object


            ' Same flow as Approve, with "CN" as the success code.
            IsCountExceeded = FnSaveValues()

            If IsCountExceeded <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                ViewState("ClrKeyFlds") = True
                ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("CN", True)
            End If

        Catch
            Throw
        End Try

    End Sub


    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' This procedure is to process Execute action
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Private Sub ProcExecuteAction()

        Try

            Dim IsCountExceeded As Object

            ' On success nothing is reloaded and neither clear flag changes, so both keep the
            ' values set by the earlier action.
            IsCountExceeded = FnExecuteValues()

            If IsCountExceeded <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("E", True)
            End If


        Catch
            Throw
        End Try

    End Sub


    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' This procedure is to process Print action
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Private Sub ProcPrintAction()

        Try
            Dim IsCountExceeded As Object
            Dim DRow As Data.DataRow

            ' The report URL is read only after FnPrintValues returns "-1".
            IsCountExceeded = FnPrintValues()

            If IsCountExceeded <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                ' Takes the first row of TBLCONTROLDEF. If that table has no rows, Rows(0) throws
                ' and the Catch rethrows it.
                DRow = dsFlds.Tables("TBLCONTROLDEF").Rows(0)

                ' The URL column is passed as-is to ProcGenerateRpt, which escapes backslashes
                ' before building the script.
                ProcGenerateRpt(DRow("URL"))

                DRow = Nothing

                FnFocusToFirstCtl()
            End If
        Catch
            Throw
        End Try

    End Sub


    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' This procedure processes delete action
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Private Sub ProcDeleteAction()

        Try

            Dim IsCountExceeded As Object
            ' Unlike the save actions, Delete leaves ClrKeyFlds and ClrNonKeyFlds unchanged on
            ' success.
            IsCountExceeded = FnDeleteValues()
            If IsCountExceeded <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("D", True)
            End If

        Catch
            Throw
        End Try

    End Sub


    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' This procedure processes cancel action
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Private Sub ProcCancelAction()

        Try


            ' Parent-form controls are cleared only when this page is not running as a child page.
            If Not IsChildPage Then
                FnClearParentFrmCtls()
                FnClearParentFrmKeyCtls()
            End If

            ' Each status-bar text is cleared together with its matching column through
            ' FnChangeColValues, so the screen and the stored values stay consistent.
            sbRecStatus.InnerText = ""
            sbRecModifiedStatus.InnerText = ""
            sbModifiedBy.InnerText = ""
            sbModifiedDate.InnerText = ""
            FnChangeColValues("evRecStatus", "", False)
            FnChangeColValues("evRecModifiedStatus", "", False)
            FnChangeColValues("evModifiedBy", "", False)
            FnChangeColValues("evModifiedDate", "", False)

            ' Hides the child menu that ProcChildMenu may have made visible.
            Xml2.Visible = False

            ViewState("ClrKeyFlds") = True
            ViewState("ClrNonKeyFlds") = True
            ViewState("FocusToCtrl") = Nothing
            ' The session key is the screen id followed by "PrntTlBarAXN". For example, screen id
            ' "S1" clears Session("S1PrntTlBarAXN").
            Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN") = Nothing
            ViewState("OMTaskGroup") = Nothing

            FnChangeColValues("evTaskName", "", False)

            ' Non-key controls, the dataset and key controls are cleared in that order. The
            ' non-key field display is then reset with False, True.
            FnClearCtls()
            FnClearDataset()
            FnClearKeyCtls()
            FnShowNonKeyFlds(False, True)

        Catch
            Throw
        End Try

    End Sub


    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' This procedure processes clear action
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Private Sub ProcClearAction()

        Try

            ' An unset flag reads as Nothing, which does not equal True, so that group of controls
            ' is left alone until some action sets the flag.
            If ViewState("ClrKeyFlds") = True Then
                FnClearKeyCtls()
                If Not IsChildPage Then FnClearParentFrmKeyCtls()
                ' Focus moves to the first key control only if no "focus" script was already
                ' registered in this request, for example by SetFocus.
                If Not IsStartupScriptRegistered("focus") Then FnFocusToFirstKCtl()
            End If

            If ViewState("ClrNonKeyFlds") = True Then
                FnClearCtls()
                If Not IsChildPage Then FnClearParentFrmCtls()
                ' Same focus guard as above. When both flags are True and no focus was set before,
                ' the first-key-control call registers "focus" first, so this call is skipped.
                If Not IsStartupScriptRegistered("focus") Then FnFocusToFirstCtl()
            End If
            ' The dataset is cleared whatever the two flags say.
            FnClearDataset()

        Catch
            Throw
        End Try

    End Sub


    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' This procedure processes edit action
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Private Sub ProcEditAction()

        Try
            Dim IsCountExceeded As Object

            ' Edit and Add both load through FnRetValues and show the same failure handling.
            IsCountExceeded = FnRetValues()

            If IsCountExceeded <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            End If

            FnRetriveFromDs()

            ' A modified status of "Y" inserts "D|Y:" after the "#". For example, "A" with
            ' existing "B" gives "A#D|Y:B" instead of "A#B".
            If FnRtnColValue("evRecModifiedStatus") = "Y" Then
                HdnDynTlBrChange.Value = ToolTxt.Value & "#D" & "|" & "Y" & ":" & HdnDynTlBrChange.Value
            Else
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
            End If
            ViewState("ClrKeyFlds") = False
            ViewState("ClrNonKeyFlds") = False
            FnShowNonKeyFlds(True, True)
            FnEnableBtnCtls(True)
            ' Runs after buttons are enabled, so with HDNDisableAll set to "Y" the record is shown
            ' read-only but the buttons still work.
            If HDNDisableAll.Value = "Y" Then
                FnEnableCtls(False)
                FnEnableSubCtls(False)
            End If


        Catch
            Throw
        End Try

    End Sub


    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' This procedure processes add action
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Private Sub ProcAddAction()

        Try

            Dim IsCountExceeded As Object

            IsCountExceeded = FnRetValues()

            If IsCountExceeded <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            End If

            ' Parent-form and own non-key controls are cleared before the dataset reload, so
            ' fields are refilled only from fresh values.
            If Not IsChildPage Then
                FnClearParentFrmCtls()
            End If

            FnClearCtls()
            FnRetriveFromDs()
            HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
            ' The flags keep key values on the next clear and wipe only the non-key fields.
            ViewState("ClrKeyFlds") = False
            ViewState("ClrNonKeyFlds") = True
            FnShowNonKeyFlds(True, True)
            FnEnableBtnCtls(True)

        Catch
            Throw
        End Try

    End Sub


    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' This procedure processes main page open action
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Private Sub ProcMainPgOpenAction()

        Try

            Dim StrMenuId As String                         'To Store Page Menu Id
            Dim StrScrID As String                          'To Store Page Screen Id
            Dim StrMenuPath As String                       'To Store Menu Path
            Dim StrACR As String                            'To Store Action
            Dim IsCountExceeded As Object


            StrMenuId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            StrScrID = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            StrMenuPath = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            ' Position 4 is carried into the redirect as the ACR query-string value.
            StrACR = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)

            IsCountExceeded = FnRetValues()

            ' On failure DoLdCMenu is set to "N", and no storage or session copy is made.
            If IsCountExceeded <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                ViewState("DoLdCMenu") = "N"
                Exit Sub
            End If

            ' Entity columns and dataset fields are stored before the redirect, so the target page
            ' can pick them up.
            AsgnEntColintoStorage()

            AsgnDsfldsintoSession()
            ViewState("DoLdCMenu") = "Y"


            If IsChildPage Then
                ' Passing False to Redirect does not end the response, so the rest of the page
                ' lifecycle still runs. Only the menu path is URL-encoded. The child form adds
                ' CHILD=YES.
                Response.Redirect(StrOpenPageName & "?ACR=" & StrACR & "&MID=" & StrMenuId & "&SCR=" & StrScrID & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrMenuPath) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
            Else

                Response.Redirect(StrOpenPageName & "?ACR=" & StrACR & "&MID=" & StrMenuId & "&SCR=" & StrScrID & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrMenuPath) & "&SCRTYP=" & StrScrType, False)
            End If

        Catch
            Throw
        End Try

    End Sub


    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' This procedure processes view page open action
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Private Sub ProcViewPgOpenAction()

        Try
            ' ToolTxt is forced to "V" before any use, so the toolbar change below starts with
            ' "V#".
            ToolTxt.Value = "V"
            FnChangeToPreTBAction()

            FnRetriveFromDs()


            HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
            ViewState("ClrKeyFlds") = False
            ViewState("ClrNonKeyFlds") = False
            ' All data controls are disabled and only buttons are enabled, which gives a view-only
            ' screen.
            FnShowNonKeyFlds(True, False)
            FnEnableCtls(False)
            FnEnableSubCtls(False)
            FnEnableBtnCtls(True)
            SetFocus("txtGetIt")

        Catch
            Throw
        End Try

    End Sub


    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' This procedure change the toolbar to previous toolbar
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Private Sub FnChangeToPreTBAction()

        Try
            Dim StrChngTlBr As String
            Dim StrTmpTlBrType As String


            ' Under late binding an empty-string ScrType equals Nothing, so it falls through to
            ' the child-page test, as an unset value does.
            If ViewState("ScrType") <> Nothing Then
                StrTmpTlBrType = ViewState("ScrType")
            ElseIf blnHasChildPage Then
                StrTmpTlBrType = "Y"
            Else
                StrTmpTlBrType = "N"
            End If

            ' The trimmed toolbar type is kept in HdnScrType and also written into the script.
            HdnScrType.Value = Trim(StrTmpTlBrType)

            ' Both calls use the same type. For example, "Y" gives
            ' objTB.Build('Y');objTB.fnChangeTBBtn('Y').
            StrChngTlBr = "<SCRIPT language='javascript'>objTB.Build('" & Trim(StrTmpTlBrType) & "');objTB.fnChangeTBBtn('" & Trim(StrTmpTlBrType) & "');</SCRIPT>"

            RegisterStartupScript("ChangeToPreTBAction", StrChngTlBr)

        Catch
            Throw
        End Try

    End Sub


    '''<Summary>
    ''' Sets the focus to the specified control in the page
    ''' </Summary>
    ''' <param name="ctrl">Control name</param>
    ''' -----------------------------------------------------------------------------
    Private Sub SetFocus(ByVal ctrl As String)

        Try
            ' The script focuses the element only when it is not disabled. If no element has that
            ' id, getElementById returns null and the script fails in the browser.
            Dim strScript As String = "<SCRIPT language='javascript'>" & _
                                    "if (document.getElementById('" & ctrl & "').disabled == false)" & _
                                    "{document.getElementById('" & ctrl & "').focus()};" & _
                                     "</SCRIPT>"

            ' Registered under the "focus" key, which ProcClearAction tests. Only the first
            ' registration in a request takes effect.
            RegisterStartupScript("focus", strScript)

        Catch
            Throw
        End Try

    End Sub


    '''<Summary>
    ''' Registers the OM Task Group (if any) in Web page and executes
    ''' </Summary>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Private Sub ProcRegStartOMTask(ByVal strTaskGroup As String, Optional ByVal IsFromPB As Boolean = False)

        Try
            ' strTaskGroup is placed inside the script tag without changes.
            Dim StrScript As String = "<SCRIPT language='javascript'>" & strTaskGroup & "</SCRIPT>"
            'Call Back from OnBefore at Page Level shd not execute task, so changing RegisterStartupScript to differentiate and execute OMTask only in virgin page call back
            If Not IsFromPB Then
                RegisterStartupScript("OMTask", StrScript)
            Else
                RegisterStartupScript("DefaultOMTask", StrScript)
            End If

        Catch
            Throw
        End Try

    End Sub


    ''' <Summary>
    ''' Initialise OM Task DS
    ''' </Summary>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Private Sub ProcClearOMTaskDS(ByRef dsFlds As DataSet)

        Try
            ' An empty TBLOMTASK gives -1, so the loop does not run. Otherwise every row has its
            ' seven control-state columns set to empty strings.
            Dim FieldCount As Integer = dsFlds.Tables("TBLOMTASK").Rows.Count - 1
            Dim DRow As DataRow
            Dim intCount As Integer
            For intCount = 0 To FieldCount Step 1
                DRow = dsFlds.Tables("TBLOMTASK").Rows(intCount)
                DRow("CTLID") = ""
                DRow("ENABLE") = ""
                DRow("VISIBLE") = ""
                DRow("READONLY") = ""
                DRow("ROWHIDE") = ""
                DRow("CLEARCTL") = ""
                DRow("FOCUSTOCTRL") = ""
                DRow = Nothing
            Next

        Catch
            Throw
        End Try

    End Sub


    ''' <Summary>
    ''' Assigns captions from Resource file to relevant controls in DOM and DS
    ''' </Summary>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Private Sub ProcAsgnCaptn(ByRef xmlDoc As Xml.XmlDocument, ByVal DView As DataView)

        ' Position 1 of the hidden value is used as the name prefix. It is read outside the Try
        ' block.
        Dim StrPageName As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)

        Try
            Dim intCount As Integer
            Dim strQuery As String
            Dim nlCaptn As System.Xml.XmlNodeList
            Dim nCaptn As System.Xml.XmlNode
            For intCount = 0 To DView.Count - 1 Step 1
                ' Mid skips the prefix and one separator character. For example, prefix "M01" and
                ' Name "M01_txtA" give Mid(..., 5) = "txtA", which is matched against PageCtlName
                ' under DETAIL/Table.
                strQuery = "DETAIL/Table[PageCtlName='" & Mid(CStr(DView(intCount).Item("Name")), StrPageName.Length + 2) & "']/PageCtlName"
                nCaptn = xmlDoc.SelectSingleNode(strQuery)
                If Not IsNothing(nCaptn) Then
                    nlCaptn = nCaptn.ParentNode.SelectNodes("PageCtlCaption")
                    ' Only the first PageCtlCaption sibling gets the view's Value. A control with
                    ' no caption node is skipped.
                    If nlCaptn.Count > 0 Then
                        nlCaptn.Item(0).InnerText = DView(intCount).Item("Value")
                    End If
                End If
            Next
        Catch
            Throw
        End Try

    End Sub


    ''' <Summary>
    ''' Form and Process Child Menu XML
    ''' </Summary>
    '''<param name="StrToolTxt">To check Tool text(Edit,Delete etc...)</param>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Private Sub ProcChildMenu(ByVal StrToolTxt As String)

        Try
            Dim dsXml As New DataSet
            Dim relChUsr As DataRelation
            Dim ni As Integer


            Dim strMenuId As String
            Dim CholdXml As String
            Dim xmlDoc As New Xml.XmlDocument

            ' A MID query-string value takes priority over position 1 of the hidden field.
            If Request.QueryString("MID") <> "" Then
                strMenuId = Request.QueryString("MID")
            Else
                strMenuId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            End If

            ' The first argument joins the user id, screen id, the current date in
            ' Global_asax.DateFormat, two spaces and the time of day.
            dsXml = ObjOmMgr.FnGetChildMnuDetl(Session("evUsrId") + FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Format(Now.Date, Global_asax.DateFormat) + "  " + Now.TimeOfDay.ToString, StrToolTxt, Session("evUsrId"), strMenuId, Session("evJobRole"))

            ' The DataSetName becomes the root element name produced by GetXml.
            dsXml.DataSetName = "menubars"

            If dsXml.Tables.Count > 0 Then
                dsXml.Tables(0).TableName = "menus"

                ' A first column named "Exit" in the first table hides the menu and stops all
                ' further processing.
                If dsXml.Tables(0).Columns(0).ColumnName = "Exit" Then
                    Xml2.Visible = False
                    Exit Sub
                End If
            End If

            If dsXml.Tables.Count > 1 Then
                ' An empty second table also hides the menu.
                If dsXml.Tables(1).Rows.Count = 0 Then
                    Xml2.Visible = False
                    Exit Sub
                End If

                dsXml.Tables(1).TableName = "items"
                ' Nested relations make GetXml write child rows inside their parent elements. Here
                ' the first column of menus links to the first column of the second table.
                relChUsr = New DataRelation("items", dsXml.Tables(0).Columns(0), dsXml.Tables(1).Columns(0), True)
                dsXml.Relations.Add(relChUsr)
                relChUsr.Nested = True
            End If

            ' Table 1 is renamed again to "items1". Each level links its second column to the
            ' first column of the next table. For example, three tables give menus, items1 and
            ' items2, linked by relations "items" and "items1".
            For ni = 1 To dsXml.Tables.Count - 1
                dsXml.Tables(ni).TableName = "items" & ni

                If ni + 1 <= dsXml.Tables.Count - 1 Then
                    relChUsr = New DataRelation("items" & ni, dsXml.Tables(ni).Columns(1), dsXml.Tables(ni + 1).Columns(0), True)
                    dsXml.Relations.Add(relChUsr)
                    relChUsr.Nested = True
                End If
            Next

            CholdXml = dsXml.GetXml()

            If dsXml.Tables.Count > 1 Then
                For ni = 1 To dsXml.Tables.Count - 1
                    ' Renaming the numbered tags gives every level the same element name "items".
                    ' Including the closing ">" means "<items1>" never matches "<items10>".
                    CholdXml = Replace(CholdXml, "<items" & ni & ">", "<items>")
                    CholdXml = Replace(CholdXml, "</items" & ni & ">", "</items>")
                Next
            End If

            If dsXml.Tables.Count > 0 Then
                ' Only runs when the dataset has tables. A dataset with no tables leaves Xml2 as
                ' it was.
                xmlDoc.LoadXml(CholdXml)
                Xml2.Document = xmlDoc
                Xml2.Visible = True
            End If


        Catch
            Throw
        End Try

    End Sub


    ''' <Summary>
    ''' Generate the report
    ''' </Summary>
    '''<param name="StrReportPath">Report Path</param>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Private Sub ProcGenerateRpt(ByVal StrReportPath As String)

        Try
            Dim strScript As String
            ' Backslashes are doubled so they survive the JavaScript single-quoted string. For
            ' example, a\b becomes a\\b.
            StrReportPath = StrReportPath.Replace("\", "\\")
            ' The fixed window name "OpenReport" makes repeated prints reuse the same browser
            ' window.
            strScript = "<script language='javascript'>window.open('" & StrReportPath & "','OpenReport','width=450,height=400,menubar=yes,resizable=yes,status=no,location=no,titlebar=no,scrollbars=yes,modal=yes')</script>"

            RegisterStartupScript("OpenReport", strScript)

        Catch
            Throw
        End Try

    End Sub


End Class
End Namespace
