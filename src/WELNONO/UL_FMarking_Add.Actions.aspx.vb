' Handles the page's toolbar actions. Most actions call a data function that returns "-1" on
' success. Any other result sends the trimmed ToolTxt value to FnShowMsgPage and stops. On success
' the handler reloads fields from dsFlds with FnRetriveFromDs, puts the action code in front of
' HdnDynTlBrChange, and sets the ViewState flags ClrKeyFlds and ClrNonKeyFlds. ProcClearAction
' reads those flags on a later postback. The shared state is the dsFlds DataSet (saved in Session
' under a key made from the screen id), those ViewState flags and the hidden fields. The helpers
' emit client script through RegisterStartupScript under fixed keys, and ProcClearAction checks
' the "focus" key so that focus set earlier in the same request is kept.
#Region "Imports"
Imports System.IO
Imports System.Xml
Imports System.Web.UI
Imports OM_SysAdmin
Imports DAL_SysAdmin
Imports System.Data
#End Region

Namespace WELNONO
Partial Class UL_FMarking_Add
    Inherits System.Web.UI.Page

    '---------------------------------------------------
    'GLOBAL STATEMENTS
    '------------------------------------------------------

#Region "Procedures"

    ''' <summary>
    ''' Saves dsFlds in Session under the screen id (part 2 of HdnPageQryStrVal) plus "Dsflds", so
    ''' screen id "S01" gives the key "S01Dsflds". This lets the DataSet outlive the redirect in
    ''' ProcMainPgOpenAction, and GetDsfldsFrmSession reads it back with the same key.
    ''' </summary>
    Private Sub AsgnDsfldsintoSession()
        Try
            Dim strSession As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Session(strSession & "Dsflds") Is Nothing Then
                Session.Add(strSession & "Dsflds", dsFlds)
            Else
                Session(strSession & "Dsflds") = dsFlds
            End If
        Catch
            ' A bare Throw rethrows the original exception with its stack trace; every procedure
            ' in this file ends with this same pattern.
            Throw
        End Try
    End Sub


    ''' <summary>
    ''' Reverses AsgnDsfldsintoSession. When the key has no entry, dsFlds keeps whatever value it
    ''' already had.
    ''' </summary>
    Private Sub GetDsfldsFrmSession()
        Try
            Dim strSession As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Not Session(strSession & "Dsflds") Is Nothing Then
                dsFlds = CType(Session(strSession & "Dsflds"), DataSet)

            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Reloads the per-request values from Session. The language falls back to evBrDefLangId when
    ''' the user's browser language is not set. StrScrType, read from the SCRTYP query string, is
    ''' later forwarded in the redirect URL built by ProcMainPgOpenAction.
    ''' </summary>
    Private Sub ProcRefreshSessions()
        Try
            'REFRESH LATEST BROWSER LANG SESSION VALUES
            If Not IsNothing(Session("evUsrBrwLang")) Then
                strlang = CStr(Session("evUsrBrwLang"))
            Else
                strlang = CStr(Session("evBrDefLangId"))
            End If

            'BUSINESS DATE
            tdBusDt.InnerText = CStr(Session("evBusnsDt"))

            'DATE PANELS
            sbDatePnl.InnerText = CStr(Now.Date)

            'RECSTATUS MODIFIED STATUS
            Call FnRecModifyStatus(False)

            'RETRIVE THE SCREEN TYPE
            StrScrType = Request.QueryString("SCRTYP")

        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Reads the first three delimited parts of HdnPageQryStrVal: the menu id, the screen id and
    ''' the menu path. ProcMainPgOpenAction and the Session keys in this file use these same
    ''' positions.
    ''' </summary>
    Private Sub ProcAsgnEntValues()
        Try
            'ASSIGN MENU ID AND SCREEN ID
            HdnMenuID.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            HdnScreenID.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)

            'MENU PATH
            tdMenuPath.InnerText = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)

            'BANK NAME
            tdBankName.InnerText = CStr(Session("evBnkName") & "-" & Session("evBrName"))

            'COMPANY NAME
            LBLCmpName.Text = CStr(Session("evCmpName"))

            'PRODUCT NAME
            tdPrdDesc.InnerText = CStr(Session("evPrdDesc"))

            'USER PANEL
            sbUsrPnl.InnerText = CStr(Session("evUsrId") & "[" & Session("evJobRole") & "]")

        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Saves a draft. With Option Strict off, the Object result from FnSaveValues is compared to
    ''' the string "-1". On failure the screen is left as it is. On success both clear flags are set
    ''' and message code "F" is shown.
    ''' </summary>
    Private Sub ProcDraftAction()
        Dim tmpTaskGrp As Object
        Try
            tmpTaskGrp = FnSaveValues()
            'Check if Any Errors in Save
            If tmpTaskGrp <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub

            Else
                'Refresh DataSet With Lastest Savedata
                FnRetriveFromDs()
                'Refresh DynamicToolbar
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                ' Setting both flags True makes the next ProcClearAction empty the key and non-key
                ' fields. The Get and View actions set them False so the record they loaded stays
                ' on screen.
                Me.ViewState.Item("ClrKeyFlds") = True
                Me.ViewState.Item("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                Call FnShowMsgPage("F", True)

            End If

        Catch
            Throw

        End Try
    End Sub
    ''' <summary>
    ''' Loads history. It uses the same success path as the save actions but keeps the fields, calls
    ''' FnShowNonKeyFlds(False, True), enables the buttons and focuses txtGetIt. That focus is
    ''' registered under the "focus" key, which ProcClearAction respects.
    ''' </summary>
    Private Sub ProcGetHistoryAction()
        Dim tmpTaskGrp As Object
        Try
            tmpTaskGrp = FnGetHistoryValues()
            If tmpTaskGrp <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            Else
                'Refresh DataSet With Lastest Savedata
                FnRetriveFromDs()
                'Refresh DynamicToolbar
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                Me.ViewState.Item("ClrKeyFlds") = False
                Me.ViewState.Item("ClrNonKeyFlds") = False
                'Display
                FnShowNonKeyFlds(False, True)
                FnEnableBtnCtls(True)
                'Focus
                Call SetFocus("txtGetIt")
            End If

        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Loads a draft. It differs from ProcGetHistoryAction only in calling FnShowNonKeyFlds(True,
    ''' True) and in not setting focus.
    ''' </summary>
    Private Sub ProcGetDraftAction()
        Dim tmpTaskGrp As Object
        Try
            tmpTaskGrp = FnGetDraftValues()

            'Check if Any Errors in Save
            If tmpTaskGrp <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub

            Else
                'Refresh DataSet With Lastest Savedata
                FnRetriveFromDs()

                'Refresh DynamicToolbar
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value

                Me.ViewState.Item("ClrKeyFlds") = False
                Me.ViewState.Item("ClrNonKeyFlds") = False

                'Display
                FnShowNonKeyFlds(True, True)
                FnEnableBtnCtls(True)

            End If

        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Loads an unauthorised record. Key and sub-key controls are disabled after loading, so the
    ''' user cannot change which record is shown.
    ''' </summary>
    Private Sub ProcGetUnauthorised()
        Dim tmpTaskGrp As Object
        Try
            tmpTaskGrp = FnGetUnauthorised()

            'Check if Any Errors in Save
            If tmpTaskGrp <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub

            Else
                'Refresh DataSet With Lastest Savedata
                FnRetriveFromDs()

                'Refresh DynamicToolbar
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value

                Me.ViewState.Item("ClrKeyFlds") = False
                Me.ViewState.Item("ClrNonKeyFlds") = False

                'Display
                FnShowNonKeyFlds(False, False)
                FnEnableKeyCtls(False)
                FnEnableSubKeyCtls(False)
                FnEnableBtnCtls(True)
                Call SetFocus("txtGetIt")

            End If

        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Runs the same flow as ProcDraftAction. The only difference is message code "AP".
    ''' </summary>
    Private Sub ProcApprovalAction()
        Dim tmpTaskGrp As Object
        Try
            tmpTaskGrp = FnSaveValues()
            'Check if Any Errors in Save
            If tmpTaskGrp <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub

            Else
                'Refresh DataSet With Lastest Savedata
                FnRetriveFromDs()
                'Refresh DynamicToolbar
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                Me.ViewState.Item("ClrKeyFlds") = True
                Me.ViewState.Item("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                Call FnShowMsgPage("AP", True)

            End If


        Catch
            Throw

        End Try
    End Sub
    ''' <summary>
    ''' Runs the same flow as ProcDraftAction, with message code "R".
    ''' </summary>
    Private Sub ProcRejectAction()
        Dim tmpTaskGrp As Object
        Try
            tmpTaskGrp = FnSaveValues()
            'Check if Any Errors in Save
            If tmpTaskGrp <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub

            Else
                'Refresh DataSet With Lastest Savedata
                FnRetriveFromDs()
                'Refresh DynamicToolbar
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                Me.ViewState.Item("ClrKeyFlds") = True
                Me.ViewState.Item("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                Call FnShowMsgPage("R", True)
            End If

        Catch
            Throw

        End Try
    End Sub
    ''' <summary>
    ''' Runs the same flow as ProcDraftAction, with message code "CN".
    ''' </summary>
    Private Sub ProcConfirmAction()
        Dim tmpTaskGrp As Object
        Try
            tmpTaskGrp = FnSaveValues()
            'Check if Any Errors in Save
            If tmpTaskGrp <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub

            Else
                'Refresh DataSet With Lastest Savedata
                FnRetriveFromDs()
                'Refresh DynamicToolbar
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                Me.ViewState.Item("ClrKeyFlds") = True
                Me.ViewState.Item("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                Call FnShowMsgPage("CN", True)
            End If

        Catch
            Throw

        End Try
    End Sub
    ''' <summary>
    ''' Executes. Unlike the save actions, it neither reloads the DataSet, nor changes
    ''' HdnDynTlBrChange, nor touches the clear flags, so the flags keep the values set by the
    ''' previous action.
    ''' </summary>
    Private Sub ProcExecuteAction()
        Dim tmpTaskGrp As Object
        Try

            tmpTaskGrp = FnExecuteValues()
            'Check if Any Errors in Save
            If tmpTaskGrp <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub

            Else
                'Reset the Toolbar
                HdnErrMsgTxt.Value = "-1"
                Call FnShowMsgPage("E", True)

            End If

        Catch
            Throw

        End Try

    End Sub
    ''' <summary>
    ''' Prints. On success it opens the URL column of the first TBLCONTROLDEF row in dsFlds. That
    ''' table must hold at least one row; otherwise Rows(0) throws and the exception is rethrown.
    ''' </summary>
    Private Sub ProcPrintAction()
        Dim tmpTaskGrp As Object
        Try
            Dim dr As DataRow
            tmpTaskGrp = FnPrintValues()
            'Check if Any Errors in Save
            If tmpTaskGrp <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub

            Else
                dr = dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                Call ProcGenerateRpt(CStr(dr("URL")))
                dr = Nothing
                FnFocusToFirstCtl()

            End If

        Catch
            Throw

        End Try

    End Sub
    ''' <summary>
    ''' Deletes. On success it refreshes the DataSet and toolbar and shows code "D", but it leaves
    ''' the ViewState clear flags as they were.
    ''' </summary>
    Private Sub ProcDeleteAction()
        Dim tmpTaskGrp As Object
        Try
            tmpTaskGrp = FnDeleteValues()

            'Check if Any Errors in Delete
            If tmpTaskGrp <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            Else
                'Refresh DataSet With Lastest Savedata
                FnRetriveFromDs()
                'Refresh DynamicToolbar
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                HdnErrMsgTxt.Value = "-1"
                Call FnShowMsgPage("D", True)
            End If

        Catch
            Throw

        End Try

    End Sub
    ''' <summary>
    ''' Resets the screen. It blanks the record-status bar labels and the matching ev columns
    ''' through FnChangeColValues, hides the child menu, and sets both clear flags. It also drops
    ''' the stored focus target and task group before clearing controls, the DataSet and key
    ''' controls.
    ''' </summary>
    Private Sub ProcCancelAction()
        Try

            'Clear Only if it is not a Child Page
            If IsChildPage = False Then
                FnClearParentFrmCtls()
                FnClearParentFrmKeyCtls()
            End If
            'Remove the Extra ValueToHold Field if any...
            sbRecStatus.InnerText = ""
            sbRecModifiedStatus.InnerText = ""
            sbModifiedBy.InnerText = ""
            sbModifiedDate.InnerText = ""
            FnChangeColValues("evRecStatus", "", False)
            FnChangeColValues("evRecModifiedStatus", "", False)
            FnChangeColValues("evModifiedBy", "", False)
            FnChangeColValues("evModifiedDate", "", False)
            Xml2.Visible = False

            Me.ViewState.Item("ClrKeyFlds") = True
            Me.ViewState.Item("ClrNonKeyFlds") = True
            Me.ViewState.Item("FocusToCtrl") = Nothing
            ' Clears this screen's parent-toolbar entry, whose Session key is the screen id
            ' followed by "PrntTlBarAXN".
            Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN") = Nothing 'Parent Screens TB 32 P11
            Me.ViewState.Item("OMTaskGroup") = Nothing
            FnChangeColValues("evTaskName", "", False) 'Cancel, Clean MyVal

            FnClearCtls()
            FnClearDataset()
            FnClearKeyCtls()
            FnShowNonKeyFlds(False, True)

        Catch
            Throw

        End Try
    End Sub
    ''' <summary>
    ''' Clears what earlier actions marked in ViewState. A flag that was never set is Nothing, which
    ''' does not compare equal to True, so in that case only the DataSet is cleared.
    ''' </summary>
    Private Sub ProcClearAction()
        Try
            If Me.ViewState.Item("ClrKeyFlds") = True Then
                FnClearKeyCtls()

                'Clear Only if it is not a Child Page
                If IsChildPage = False Then
                    FnClearParentFrmKeyCtls()
                End If

                'Focus to First Control
                If Not IsStartupScriptRegistered("focus") Then
                    FnFocusToFirstKCtl()
                End If
            End If

            If Me.ViewState.Item("ClrNonKeyFlds") = True Then

                FnClearCtls()

                'Clear Only if it is not a Child Page
                If IsChildPage = False Then
                    FnClearParentFrmCtls()
                End If

                'Focus to First Control
                If Not IsStartupScriptRegistered("focus") Then
                    FnFocusToFirstCtl()
                End If
            End If

            'Clear Dataset Also
            FnClearDataset()


        Catch
            Throw

        End Try
    End Sub
    ''' <summary>
    ''' Loads a record for editing. When the evRecModifiedStatus column is "Y", "D|Y:" is inserted
    ''' after the separator. For example, ToolTxt "E" with a previous value "X" gives "E#D|Y:X"
    ''' instead of "E#X".
    ''' </summary>
    Private Sub ProcEditAction()
        Dim tmpTaskGrp As Object
        Try
            tmpTaskGrp = FnRetValues()
            'Check if Any Errors in RetValues
            If tmpTaskGrp <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub

            Else
                'Refresh DataSet With Lastest Savedata
                FnRetriveFromDs()
                'Refresh DynamicToolbar
                If FnRtnColValue("evRecModifiedStatus") = "Y" Then
                    HdnDynTlBrChange.Value = ToolTxt.Value & "#" & "D|Y:" & HdnDynTlBrChange.Value
                Else
                    HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                End If
                Me.ViewState.Item("ClrKeyFlds") = False
                Me.ViewState.Item("ClrNonKeyFlds") = False

                FnShowNonKeyFlds(True, True)
                FnEnableBtnCtls(True)

                ' HDNDisableAll "Y" disables the input and sub controls after the buttons are
                ' enabled, so the buttons stay usable on a read-only record.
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
    ''' Prepares an add. Non-key controls, and the parent form's controls when this is not a child
    ''' page, are cleared before the DataSet is reloaded. The flags False/True then keep the entered
    ''' keys but let a later Clear wipe the other fields.
    ''' </summary>
    Private Sub ProcAddAction()
        Dim tmpTaskGrp As Object
        Try
            tmpTaskGrp = FnRetValues()
            'Check if Any Errors in RetValues
            If tmpTaskGrp <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub

            Else
                'Clear Only if it is not ChildPage
                If IsChildPage = False Then
                    FnClearParentFrmCtls()
                End If
                FnClearCtls()
                'Refresh DataSet With Lastest Savedata
                FnRetriveFromDs()
                'Refresh DynamicToolbar
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                Me.ViewState.Item("ClrKeyFlds") = False
                Me.ViewState.Item("ClrNonKeyFlds") = True
                FnShowNonKeyFlds(True, True)
                FnEnableBtnCtls(True)

            End If

        Catch
            Throw

        End Try
    End Sub
    ''' <summary>
    ''' Opens the target page. Parts 1 to 4 of HdnPageQryStrVal become MID, SCR, MPT and ACR in the
    ''' redirect URL. DoLdCMenu records whether the open succeeded.
    ''' </summary>
    Private Sub ProcMainPgOpenAction()
        Dim strMenuId As String
        Dim strMenuPath As String
        Dim strScrId As String
        Dim tmpTaskGrp As Object
        Dim strOpenParams As String
        Try
            strMenuId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            strScrId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            strMenuPath = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            strOpenParams = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)

            tmpTaskGrp = FnRetValues()
            'Check for any errors in FnRetValue
            If tmpTaskGrp <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Me.ViewState.Item("DoLdCMenu") = "N"
                Exit Sub
            Else
                ' Stores state in Session before the redirect, because the current page's objects
                ' are not available to the next request.
                AsgnEntColintoStorage()
                AsgnDsfldsintoSession()
                Me.ViewState.Item("DoLdCMenu") = "Y"
                If IsChildPage = True Then
                    ' Only the menu path is URL-encoded. For example, "Home > Add" becomes
                    ' "Home+%3e+Add". Passing False lets the current request finish instead of
                    ' ending the response. Child pages also carry CHILD=YES.
                    Response.Redirect(StrOpenPageName & "?ACR=" & strOpenParams & "&MID=" & strMenuId & "&SCR=" & strScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMenuPath) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                Else
                    Response.Redirect(StrOpenPageName & "?ACR=" & strOpenParams & "&MID=" & strMenuId & "&SCR=" & strScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMenuPath) & "&SCRTYP=" & StrScrType, False)
                End If
            End If


        Catch
            Throw

        End Try
    End Sub
    ''' <summary>
    ''' Opens the page in view mode. ToolTxt is set to "V" before the toolbar script and
    ''' HdnDynTlBrChange are built, so both use "V". All input controls are then disabled while the
    ''' buttons stay enabled.
    ''' </summary>
    Private Sub ProcViewPgOpenAction()
        Try
            ToolTxt.Value = "V"
            Call FnChangeToPreTBAction()
            'Refresh DataSet With Lastest Savedata
            FnRetriveFromDs()
            'Refresh DynamicToolbar
            HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
            Me.ViewState.Item("ClrKeyFlds") = False
            Me.ViewState.Item("ClrNonKeyFlds") = False

            FnShowNonKeyFlds(True, False)
            FnEnableCtls(False)
            FnEnableSubCtls(False)
            FnEnableBtnCtls(True)
            'Focus
            Call SetFocus("txtGetIt")
        Catch
            Throw
        End Try
    End Sub
#End Region

#Region "Commonly Used Procedures - Please Do NOT make any CHANGES"

    ''' <summary>
    ''' Chooses the toolbar mode. ViewState ScrType is used when set, otherwise "Y" when
    ''' blnHasChildPage is True, otherwise "N". The mode is stored in HdnScrType and passed to the
    ''' client-side objTB.Build and fnChangeTBBtn calls.
    ''' </summary>
    Private Sub FnChangeToPreTBAction()
        Dim strjs As String
        Dim strBxVal As String
        Try
            If Me.ViewState.Item("ScrType") <> Nothing Then
                strBxVal = CStr(Me.ViewState.Item("ScrType"))
            ElseIf blnHasChildPage = True Then
                strBxVal = CStr("Y")
            Else
                strBxVal = CStr("N")
            End If
            HdnScrType.Value = Trim(strBxVal)
            strjs = "<SCRIPT language='javascript'>objTB.Build('" & Trim(strBxVal) & "');objTB.fnChangeTBBtn('" & Trim(strBxVal) & "');</SCRIPT>"
            RegisterStartupScript("ChangeToPreTBAction", strjs)
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' The emitted script focuses the element only when it is not disabled. Its "focus" key is the
    ''' one ProcClearAction checks with IsStartupScriptRegistered.
    ''' </summary>
    Private Sub SetFocus(ByVal ctrl As String)
        Try
            Dim strscr As String
            strscr = "<SCRIPT language='javascript'>if (document.getElementById('" & ctrl & "').disabled == false){document.getElementById('" & ctrl & "').focus()};</SCRIPT>"
            RegisterStartupScript("focus", strscr)
        Catch
            Throw

        End Try
    End Sub
    ''' <summary>
    ''' Wraps the given script text in script tags. The two separate keys allow a default task
    ''' script and a normal one to be registered in the same request.
    ''' </summary>
    Private Sub ProcRegStartOMTask(ByVal strTaskGroup As String, Optional ByVal IsFromPB As Boolean = False)
        Dim strjs As String
        Try
            strjs = "<SCRIPT language='javascript'>" & strTaskGroup & "</SCRIPT>"
            If Not IsFromPB Then
                RegisterStartupScript("OMTask", strjs)
            Else
                RegisterStartupScript("DefaultOMTask", strjs)
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Blanks the seven control-behaviour columns in every TBLOMTASK row of the DataSet passed in.
    ''' The rows themselves are kept. The parameter hides the dsFlds field of the same name.
    ''' </summary>
    Private Sub ProcClearOMTaskDS(ByRef dsFlds As DataSet)
        Dim intRowCnt As Integer
        Try
            For intRowCnt = 0 To dsFlds.Tables("TBLOMTASK").Rows.Count - 1
                Dim drFlds As DataRow
                drFlds = dsFlds.Tables("TBLOMTASK").Rows(intRowCnt)
                drFlds("CTLID") = ""
                drFlds("ENABLE") = ""
                drFlds("VISIBLE") = ""
                drFlds("READONLY") = ""
                drFlds("ROWHIDE") = ""
                drFlds("CLEARCTL") = ""
                drFlds("FOCUSTOCTRL") = ""
                drFlds = Nothing
            Next
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Copies captions into xmlDoc. The menu-id prefix plus one separator character is removed from
    ''' each Name; for example, menu id "M01" and Name "M01_txtAmt" give "txtAmt". The first
    ''' PageCtlCaption beside the matching PageCtlName then takes the row's Value. Rows with no
    ''' matching node are skipped.
    ''' </summary>
    Private Sub ProcAsgnCaptn(ByRef xmlDoc As XmlDocument, ByVal DView As DataView)
        Dim strCtlCaptn As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
        Dim strDelimitedNode As String
        Dim xmlCtlNode As XmlNode
        Dim xmlNodList As XmlNodeList
        Dim i As Integer
        Try
            For i = 0 To DView.Count - 1
                strDelimitedNode = "DETAIL/Table[PageCtlName='" & Mid(DView(i)("Name"), strCtlCaptn.Length + 2) & "']/PageCtlName"
                xmlCtlNode = xmlDoc.SelectSingleNode(strDelimitedNode)
                If Not IsNothing(xmlCtlNode) Then
                    xmlNodList = xmlCtlNode.ParentNode.SelectNodes("PageCtlCaption")
                    If xmlNodList.Count > 0 Then
                        xmlNodList.Item(0).InnerText = DView(i)("Value")
                    End If
                End If
            Next
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Builds the child-menu XML for Xml2. The menu acronym comes from the MID query string, or
    ''' from part 1 of HdnPageQryStrVal when MID is empty. The first argument joins the user id,
    ''' screen id, formatted date, two spaces and the time of day.
    ''' </summary>
    Private Sub ProcChildMenu(ByVal StrToolTxt As String)
        Dim dsdata As DataSet = New DataSet()
        Dim XmlData As String
        Dim StrMnuAcr As String
        Dim tempXML As XmlDocument = New XmlDocument()
        Dim drelation As DataRelation
        Dim intCnt As Int32
        Try
            If Request.QueryString("MID") <> "" Then
                StrMnuAcr = Request.QueryString("MID")
            Else
                StrMnuAcr = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            End If
            dsdata = ObjOmMgr.FnGetChildMnuDetl(CStr(Session("evUsrId") + FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Format(Now.Date, Global_asax.DateFormat) + "  " + Now.TimeOfDay.ToString), StrToolTxt, Session("evUsrId"), StrMnuAcr, Session("evJobRole"))
            dsdata.DataSetName = "menubars"
            If dsdata.Tables.Count > 0 Then
                dsdata.Tables(0).TableName = "menus"
                ' A first column named "Exit" means there is no child menu, so the control is
                ' hidden and nothing more is built.
                If dsdata.Tables(0).Columns(0).ColumnName = "Exit" Then Xml2.Visible = False : Exit Sub
            End If
            'If the table name is items then check that the value contains null in Label Column
            'If null value exists in label column then hide the child menu

            If dsdata.Tables.Count > 1 Then
                ' An empty second table also hides the menu.
                If dsdata.Tables(1).Rows.Count = 0 Then
                    Xml2.Visible = False : Exit Sub
                Else
                    dsdata.Tables(1).TableName = "items"
                    ' Links menus column 0 to the second table's column 0. Nested is set so that
                    ' GetXml writes child rows inside their parent element.
                    drelation = New DataRelation("items", dsdata.Tables(0).Columns(0), dsdata.Tables(1).Columns(0), True)
                    dsdata.Relations.Add(drelation)
                    drelation.Nested = True
                End If
            End If

            ' Set the relations for the datasets
            For intCnt = 1 To dsdata.Tables.Count - 1
                dsdata.Tables(intCnt).TableName = "items" & intCnt
                If intCnt + 1 <= dsdata.Tables.Count - 1 Then
                    drelation = New DataRelation("items" & intCnt, dsdata.Tables(intCnt).Columns(1), dsdata.Tables(intCnt + 1).Columns(0), True)
                    dsdata.Relations.Add(drelation)
                    drelation.Nested = True
                End If
            Next

            XmlData = dsdata.GetXml()

            ' while serializing the dataset , the <items1> tags will be added to next nested level, so let us just remove the item sequence
            If dsdata.Tables.Count > 1 Then
                ' Turns each itemsN tag back into a plain items tag, so every nesting level uses
                ' the same element name.
                For intCnt = 1 To dsdata.Tables.Count - 1
                    XmlData = Replace(XmlData, "<items" & intCnt & ">", "<items>")
                    XmlData = Replace(XmlData, "</items" & intCnt & ">", "</items>")
                Next
            End If

            ' Xml2 is loaded only when the DataSet has at least one table; otherwise its
            ' visibility is left unchanged.
            If dsdata.Tables.Count > 0 Then
                tempXML.LoadXml(XmlData)
                Xml2.Document = tempXML
                Xml2.Visible = True
            End If

        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Doubles each backslash so the path stays intact inside the JavaScript string literal;
    ''' "reports\a.aspx" is written as "reports\\a.aspx". Every report opens in the window named
    ''' OpenReport, so a later print reuses that window.
    ''' </summary>
    Private Sub ProcGenerateRpt(ByVal StrReportPath As String)
        Dim strjs As String
        Try
            'Implement Print Functionality
            StrReportPath = StrReportPath.Replace("\", "\\")
            strjs = "<script language='javascript'>window.open('" & StrReportPath & "','OpenReport','width=450,height=400,menubar=yes,resizable=yes,status=no,location=no,titlebar=no,scrollbars=yes,modal=yes')</script>"
            RegisterStartupScript("OpenReport", strjs)
        Catch
            Throw
        End Try
    End Sub
    Private Sub ProcAsgnValToCaptn(ByRef xmlDoc As XmlDocument)
        Dim strBnkCode As String
        Try
            strBnkCode = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)

        Catch
            Throw
        End Try
    End Sub
#End Region

End Class
End Namespace
