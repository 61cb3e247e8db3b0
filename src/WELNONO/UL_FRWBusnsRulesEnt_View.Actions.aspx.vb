' Handles the toolbar actions of a business-rules entry and view page, and writes the client-side
' scripts those actions need. Most action procedures follow one pattern. A data function returns
' "-1" on success. Any other value shows a failure message keyed by ToolTxt. On success the
' procedure reloads controls through FnRetriveFromDs, prepends the action code to HdnDynTlBrChange
' and sets the ViewState flags ClrKeyFlds and ClrNonKeyFlds, which ProcClearAction reads later to
' decide what to wipe. Toolbar rebuilds, focus, report windows and task scripts are emitted as
' startup scripts under fixed keys, so only the first registration per key in a request takes
' effect.
Imports System.Data
Imports System.Xml
Imports System.Web.UI
Imports System.Web.Security

Imports TableDefinition
Imports Microsoft.VisualBasic
Imports TTSelector
Imports CashMgtValidations
Imports TT2PhaseBS_Frw
Imports TT2PhaseEncrypt_Frw
Imports System.Web


Namespace WELNONO
Partial Public Class UL_FRWBusnsRulesEnt_View
    Inherits System.Web.UI.Page
#Region "Event Handlers"
#End Region

#Region "Controls"
#End Region

#Region "Procedures"

#Region "Assign Entity Values Ent"

    ''' <summary>
    ''' Fills the page header. Segments 1 and 2 of HdnPageQryStrVal go into the menu and screen
    ''' hidden fields, and segment 3 becomes the menu path text. Bank, branch, company, product,
    ''' user and job role come from session values; a missing entry joins as empty text, so an empty
    ''' session gives a bank label of just "-".
    ''' </summary>
    Private Sub ProcAsgnEntValues()
        Try
            HdnMenuID.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            HdnScreenID.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)

            'Assign Bank Name /Branch Name
            tdMenuPath.InnerText = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            tdBankName.InnerText = Session("evBnkName") & "-" & Session("evBrName")
            LBLCmpName.Text = Session("evCmpName")
            tdPrdDesc.InnerText = Session("evPrdDesc")
            sbUsrPnl.InnerText = Session("evUsrId") & "[" & Session("evJobRole") & "]"

        Catch
            ' The bare Throw rethrows the original exception with its stack intact; every
            ' procedure in this page uses the same pattern and leaves handling to its caller.
            Throw
        End Try

    End Sub


#End Region


#Region "View Draft History UnAthor Procedure Ent"


    ''' <summary>
    ''' Saves a draft through FnSaveValues. Only the string "-1" counts as success; anything else
    ''' shows the ToolTxt message and leaves the form as it was.
    ''' </summary>
    Private Sub ProcDraftAction()
        Try
            Dim ReturnValue As Object = FnSaveValues()
            If ReturnValue <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            Else
                FnRetriveFromDs()
                ' Prepends the current action with a "#" separator: if ToolTxt holds "A" and the
                ' field held "B", the result is "A#B", so the field grows with each action in the
                ' chain.
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                ' Both flags are true so the next ProcClearAction wipes key and non-key controls
                ' after the saved record has been reported.
                Me.ViewState("ClrKeyFlds") = True
                Me.ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("F", True)
                Exit Sub
            End If

        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Loads history values, then shows the record with key and non-key fields left in place. Both
    ''' clear flags are false, so a later ProcClearAction keeps what was loaded.
    ''' </summary>
    Private Sub ProcGetHistoryAction()
        Try
            Dim ReturnValue As Object = FnGetHistoryValues()
            If ReturnValue <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            End If

            FnRetriveFromDs()
            HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
            Me.ViewState("ClrKeyFlds") = False
            Me.ViewState("ClrNonKeyFlds") = False
            FnShowNonKeyFlds(False, True)
            FnEnableBtnCtls(True)
            ' Registers the "focus" script; because startup scripts are keyed, this blocks
            ' ProcClearAction's own focus call later in the same request.
            SetFocus("txtGetIt")



        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as the history view, but it passes True as the first FnShowNonKeyFlds argument and
    ''' sets no focus.
    ''' </summary>
    Private Sub ProcGetDraftAction()
        Try
            Dim ReturnValue As Object = FnGetDraftValues()
            If ReturnValue <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            End If
            FnRetriveFromDs()
            HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
            Me.ViewState("ClrKeyFlds") = False
            Me.ViewState("ClrNonKeyFlds") = False
            FnShowNonKeyFlds(True, True)
            FnEnableBtnCtls(True)

        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Loads an unauthorised record for viewing and disables key and sub-key controls, so the key
    ''' of the shown record cannot be edited while only the buttons stay enabled.
    ''' </summary>
    Private Sub ProcGetUnauthorised()
        Try
            Dim ReturnValue As Object = FnGetUnauthorised()
            If ReturnValue <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            End If
            FnRetriveFromDs()
            HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
            Me.ViewState("ClrKeyFlds") = False
            Me.ViewState("ClrNonKeyFlds") = False
            FnShowNonKeyFlds(False, False)
            FnEnableKeyCtls(False)
            FnEnableSubKeyCtls(False)
            FnEnableBtnCtls(True)
            SetFocus("txtGetIt")
        Catch
            Throw
        End Try
    End Sub

#End Region

#Region "Entry Form Actions Procedure Ent"

    ''' <summary>
    ''' Approval, reject and confirm all save through the same FnSaveValues call. In the code shown
    ''' they differ only in the message code passed on success ("AP", "R", "CN").
    ''' </summary>
    Private Sub ProcApprovalAction()
        Try
            Dim ReturnValue As Object = FnSaveValues()
            If ReturnValue <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                Me.ViewState("ClrKeyFlds") = True
                Me.ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("AP", True)
                Exit Sub
            End If
        Catch
            Throw
        End Try

    End Sub

    Private Sub ProcRejectAction()
        Try
            Dim ReturnValue As Object = FnSaveValues()
            If ReturnValue <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                Me.ViewState("ClrKeyFlds") = True
                Me.ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("R", True)


                Exit Sub
            End If

        Catch
            Throw
        End Try


    End Sub
    Private Sub ProcConfirmAction()
        Try
            Dim ReturnValue As Object = FnSaveValues()
            If ReturnValue <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                Me.ViewState("ClrKeyFlds") = True
                Me.ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("CN", True)
                Exit Sub
            End If

        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Execute does not reload controls or touch the clear flags, so those flags keep whatever the
    ''' previous action set.
    ''' </summary>
    Private Sub ProcExecuteAction()
        Try
            Dim ReturnValue As Object = FnExecuteValues()
            If ReturnValue <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            Else
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("E", True)
                Exit Sub
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' On success, reads the report URL from the first row of TBLCONTROLDEF in dsFlds and opens it.
    ''' That table must hold at least one row, or Rows(0) throws.
    ''' </summary>
    Private Sub ProcPrintAction()
        Try
            Dim ReturnValue As Object = FnPrintValues()
            If ReturnValue <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            Else
                Dim dr As DataRow
                dr = dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                ProcGenerateRpt(dr("URL"))
                dr = Nothing
                ' Focus goes back to the first entry control after the report script is
                ' registered.
                FnFocusToFirstCtl()
            End If


        Catch
            Throw
        End Try
    End Sub


    ''' <summary>
    ''' Delete reloads and reports "D" but leaves ClrKeyFlds and ClrNonKeyFlds at their earlier
    ''' values.
    ''' </summary>
    Private Sub ProcDeleteAction()
        Try
            Dim ReturnValue As Object = FnDeleteValues()
            If ReturnValue <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("D", True)
                Exit Sub
            End If

        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Resets the whole form. Parent-form controls are cleared only when this is not a child page.
    ''' Status bar texts and their dataset columns are emptied in pairs so screen and data agree.
    ''' The child menu is hidden, both clear flags are set, and any per-screen state is dropped
    ''' before controls, dataset and key controls are cleared.
    ''' </summary>
    Private Sub ProcCancelAction()
        Try

            If Me.IsChildPage = False Then
                FnClearParentFrmCtls()
                FnClearParentFrmKeyCtls()
            End If
            sbRecStatus.InnerText = ""
            sbRecModifiedStatus.InnerText = ""
            'clear status and modified by and date
            sbModifiedBy.InnerText = ""
            sbModifiedDate.InnerText = ""
            FnChangeColValues("evRecStatus", "", False)
            FnChangeColValues("evRecModifiedStatus", "", False)
            'clear modified by and date in dataset
            FnChangeColValues("evModifiedBy", "", False)
            FnChangeColValues("evModifiedDate", "", False)
            Xml2.Visible = False
            Me.ViewState("ClrKeyFlds") = True
            Me.ViewState("ClrNonKeyFlds") = True

            Me.ViewState("FocusToCtrl") = Nothing
            ' The session key is the screen id followed by "PrntTlBarAXN", for example
            ' "S1PrntTlBarAXN", so each screen keeps its own saved toolbar action.
            Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN") = Nothing
            Me.ViewState("OMTaskGroup") = Nothing

            FnChangeColValues("evTaskName", "", False)


            FnClearCtls()
            FnClearDataset()
            FnClearKeyCtls()
            FnShowNonKeyFlds(False, True)

        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Clears according to the flags left by the previous action. Key controls are handled before
    ''' non-key controls. In each branch, focus is moved only if no "focus" script has been
    ''' registered in this request, so an explicit SetFocus wins.
    ''' </summary>
    Private Sub ProcClearAction()
        Try
            If Me.ViewState("ClrKeyFlds") = True Then
                FnClearKeyCtls()
                If Me.IsChildPage = False Then
                    FnClearParentFrmKeyCtls()
                End If
                If Me.IsStartupScriptRegistered("focus") = False Then
                    FnFocusToFirstKCtl()
                End If
            End If

            If Me.ViewState("ClrNonKeyFlds") = True Then
                FnClearCtls()
                If Me.IsChildPage = False Then
                    FnClearParentFrmCtls()
                End If
                If Me.IsStartupScriptRegistered("focus") = False Then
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
    ''' Loads the record for editing. When evRecModifiedStatus is "Y", an extra "D|Y:" segment is
    ''' inserted: ToolTxt "E" with an existing "X" yields "E#D|Y:X".
    ''' </summary>
    Private Sub ProcEditAction()
        Try
            Dim ReturnValue As Object = FnRetValues()
            If ReturnValue <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            End If
            FnRetriveFromDs()
            If FnRtnColValue("evRecModifiedStatus") = "Y" Then
                'Change Toolbar
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & "D|Y:" & HdnDynTlBrChange.Value
            Else
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
            End If
            Me.ViewState("ClrKeyFlds") = False
            Me.ViewState("ClrNonKeyFlds") = False
            FnShowNonKeyFlds(True, True)
            FnEnableBtnCtls(True)
            ' HDNDisableAll "Y" disables entry and sub controls after the buttons were enabled,
            ' leaving a read-only record with working buttons.
            If HDNDisableAll.Value = "Y" Then
                FnEnableCtls(False)
                FnEnableSubCtls(False)
            End If

        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Clears non-key controls before reloading, so only values present in the dataset reappear.
    ''' Only ClrNonKeyFlds is set, so the next clear keeps the key while wiping the rest.
    ''' </summary>
    Private Sub ProcAddAction()
        Try
            Dim ReturnValue As Object = FnRetValues()
            If ReturnValue <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            End If
            If Me.IsChildPage = False Then
                FnClearParentFrmCtls()
            End If
            FnClearCtls()
            FnRetriveFromDs()
            HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
            Me.ViewState("ClrKeyFlds") = False
            Me.ViewState("ClrNonKeyFlds") = True
            FnShowNonKeyFlds(True, True)
            FnEnableBtnCtls(True)
        Catch
            Throw
        End Try
    End Sub

#End Region

#Region "Main Page Open View Page Open Procedure Ent"
    ''' <summary>
    ''' Opens the main page for the chosen record. On failure DoLdCMenu is "N". On success the
    ''' entity columns and dsFlds are stored, DoLdCMenu becomes "Y", and the browser is redirected
    ''' to StrOpenPageName.
    ''' </summary>
    Private Sub ProcMainPgOpenAction()

        Try
            Dim StrScrId, StrToolTxt As String
            Dim StrMenuPth As String
            Dim StrMenuId As String
            Dim ReturnValue As Object

            ' Segments 1 to 4 of HdnPageQryStrVal are menu id, screen id, menu path and toolbar
            ' action, and they become the MID, SCR, MPT and ACR query values.
            StrMenuId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            StrScrId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            StrMenuPth = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            StrToolTxt = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)

            ReturnValue = FnRetValues()

            If ReturnValue <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Me.ViewState("DoLdCMenu") = "N"
                Exit Sub
            End If
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()
            Me.ViewState("DoLdCMenu") = "Y"

            If Me.IsChildPage = True Then
                ' UrlEncode escapes characters such as "&" or spaces in the menu path so they
                ' cannot split the query string. Passing False to Redirect lets the current
                ' request finish instead of aborting the thread. Child pages add CHILD=YES.
                Response.Redirect(Me.StrOpenPageName & "?ACR=" & HttpUtility.UrlEncode(StrToolTxt) & "&MID=" & HttpUtility.UrlEncode(StrMenuId) & "&SCR=" & HttpUtility.UrlEncode(StrScrId) & _
                "&MPT=" & HttpUtility.UrlEncode(StrMenuPth) & "&SCRTYP=" & HttpUtility.UrlEncode(StrScrType) & "&CHILD=YES", False)
            Else
                Response.Redirect(Me.StrOpenPageName & "?ACR=" & HttpUtility.UrlEncode(StrToolTxt) & "&MID=" & HttpUtility.UrlEncode(StrMenuId) & "&SCR=" & HttpUtility.UrlEncode(StrScrId) & _
                "&MPT=" & HttpUtility.UrlEncode(StrMenuPth) & "&SCRTYP=" & HttpUtility.UrlEncode(StrScrType), False)
            End If

        Catch
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Opens in view mode. ToolTxt is forced to "V" before the toolbar script is built and the
    ''' record is reloaded; entry controls are disabled while buttons stay enabled.
    ''' </summary>
    Private Sub ProcViewPgOpenAction()
        Try
            ToolTxt.Value = "V"
            FnChangeToPreTBAction()
            FnRetriveFromDs()
            HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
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

    ''' <summary>
    ''' Chooses the screen type from ViewState("ScrType") when present. Otherwise it falls back to
    ''' "Y" when blnHasChildPage is true and "N" when not. It stores the type in HdnScrType and
    ''' emits a script that rebuilds the client toolbar with that type.
    ''' </summary>
    Private Sub FnChangeToPreTBAction()
        Dim strChangeTooltbar As String
        Dim StrCurScrType As String
        Try
            If Me.ViewState("ScrType") <> Nothing Then
                StrCurScrType = Me.ViewState("ScrType")
            Else
                If blnHasChildPage = True Then
                    StrCurScrType = "Y"
                Else
                    StrCurScrType = "N"
                End If
            End If
            HdnScrType.Value = Trim(StrCurScrType)
            strChangeTooltbar = "<SCRIPT language='javascript'>objTB.Build('" & Trim(StrCurScrType) & "');objTB.fnChangeTBBtn('" & Trim(StrCurScrType) & "');</SCRIPT>"
            RegisterStartupScript("ChangeToPreTBAction", strChangeTooltbar)

        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' The emitted script focuses the element only if it is not disabled. ctrl is placed raw inside
    ''' a quoted script literal, so it must be a plain element id. Only the first SetFocus per
    ''' request takes effect, because the "focus" key is then already registered.
    ''' </summary>
    Private Sub SetFocus(ByVal ctrl As String)
        Try
            Dim strFocusScript As String
            strFocusScript = "<SCRIPT language='javascript'>if (document.getElementById('" & ctrl & "').disabled == false){document.getElementById('" & ctrl & "').focus()};</SCRIPT>"
            RegisterStartupScript("focus", strFocusScript)
        Catch
            Throw
        End Try
    End Sub

#End Region

#Region "OMTask Registration"

    ''' <summary>
    ''' Registers the given task group script as a startup script
    ''' </summary>
    Private Sub ProcRegStartOMTask(ByVal strTaskGroup As String, Optional ByVal IsFromPB As Boolean = False)
        ' Wraps strTaskGroup unchanged in a script tag. IsFromPB selects the key "DefaultOMTask"
        ' or "OMTask", so one script of each kind can be registered per request, while a second
        ' call with the same choice is ignored.
        Try
            Dim strRegTaskScript As String
            strRegTaskScript = "<SCRIPT language='javascript'>" & strTaskGroup & "</SCRIPT>"
            If IsFromPB = False Then
                RegisterStartupScript("OMTask", strRegTaskScript)
            Else
                RegisterStartupScript("DefaultOMTask", strRegTaskScript)
            End If
        Catch
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' The parameter dsFlds hides any page-level dsFlds, so the rows changed are those of the
    ''' dataset passed in.
    ''' </summary>
    Private Sub ProcClearOMTaskDS(ByRef dsFlds As DataSet)
        Try
            Dim CIndex, LnCnt As Integer

            'For all the records of OM task datset
            LnCnt = dsFlds.Tables("TBLOMTASK").Rows.Count - 1
            ' Blanks the seven behaviour columns of every TBLOMTASK row but keeps the rows. An
            ' empty table gives a bound of -1, so the loop does not run.
            For CIndex = 0 To LnCnt
                'Clear the OM task recordst
                Dim drow As DataRow
                drow = dsFlds.Tables("TBLOMTASK").Rows(CIndex)

                drow("CTLID") = ""
                drow("ENABLE") = ""
                drow("VISIBLE") = ""
                drow("READONLY") = ""
                drow("ROWHIDE") = ""
                drow("CLEARCTL") = ""
                drow("FOCUSTOCTRL") = ""

                drow = Nothing
            Next

        Catch
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Copies captions from DView into the XML detail. StrColName is the menu id taken from segment
    ''' 1 of HdnPageQryStrVal.
    ''' </summary>
    Private Sub ProcAsgnCaptn(ByRef xmlDoc As XmlDocument, ByVal DView As DataView)
        'Variable Declaration
        Dim LngCnt As Integer
        Dim StrPath As String
        Dim StrColName As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), StrLngId As String
        Dim Nodelst As XmlNodeList
        Dim node As XmlNode

        Try
            'Cycle thru all field level bounddata
            For LngCnt = 0 To DView.Count - 1

                ' Mid starts after the menu id plus one separator character: menu id "M1" and Name
                ' "M1_txtAmt" give "txtAmt".
                Dim AppCtlName As String = Mid(CType(DView(LngCnt).Item("Name"), String), StrColName.Length + 2)
                StrPath = "DETAIL/Table[PageCtlName='" & AppCtlName & "']/PageCtlName"

                node = xmlDoc.SelectSingleNode(StrPath)
                ' Rows whose control has no Table node under DETAIL are skipped, and only the
                ' first PageCtlCaption sibling receives the row's Value.
                If IsNothing(node) = False Then
                    'Selects the Attribute node

                    Nodelst = node.ParentNode.SelectNodes("PageCtlCaption")
                    If Nodelst.Count > 0 Then
                        Nodelst.Item(0).InnerText = CType(DView(LngCnt).Item("Value"), String)
                    End If
                End If
            Next
        Catch
            Throw
        End Try

    End Sub

#End Region

#Region "Children Menu"
    ''' <summary>
    ''' Builds the child menu XML for Xml2. The menu id comes from the MID query value when present,
    ''' otherwise from segment 1.
    ''' </summary>
    Private Sub ProcChildMenu(ByVal StrToolTxt As String)

        Try
            Dim myDS As DataSet = New DataSet
            Dim rel As DataRelation
            Dim StrMenuId As String
            Dim theXml As String
            Dim xmldoc As New XmlDocument()
            If Request.QueryString("MID") <> "" Then
                StrMenuId = Request.QueryString("MID")
            Else
                StrMenuId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            End If

            ' The first argument joins user id, screen id, the formatted current date, two spaces
            ' and the time of day.
            myDS = ObjOmMgr.FnGetChildMnuDetl((Session("evUsrId") + FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Format(Now.Date, Global_asax.DateFormat) + "  " + Now.TimeOfDay.ToString), StrToolTxt, Session("evUsrId"), StrMenuId, Session("evJobRole"))
            myDS.DataSetName = "menubars"

            If myDS.Tables.Count > 0 Then
                myDS.Tables(0).TableName = "menus"
                ' A first column named "Exit" in the menus table hides the menu and stops without
                ' building anything.
                If myDS.Tables(0).Columns(0).ColumnName = "Exit" Then
                    Xml2.Visible = False
                    Exit Sub
                End If
            End If
            If myDS.Tables.Count > 1 Then
                If myDS.Tables(1).Rows.Count = 0 Then
                    Xml2.Visible = False
                    Exit Sub
                Else
                    myDS.Tables(1).TableName = "items"
                    ' Links menus column 0 to items column 0 as a nested relation, so GetXml
                    ' writes each item inside its parent menu element.
                    rel = New DataRelation("items", myDS.Tables("menus").Columns(0), myDS.Tables("items").Columns(0), True)
                    myDS.Relations.Add(rel)
                    rel.Nested = True
                End If
            End If

            Dim i As Integer
            ' Renames tables 1 onward to items1, items2 and so on, and chains column 1 of each
            ' table to column 0 of the next. The earlier relation still holds after table 1 is
            ' renamed, because relations refer to table objects rather than names.
            For i = 1 To myDS.Tables.Count - 1
                myDS.Tables(i).TableName = "items" & CStr(i)
                If i + 1 <= myDS.Tables.Count - 1 Then
                    rel = New DataRelation("items" & CStr(i), myDS.Tables(i).Columns(1), myDS.Tables(i + 1).Columns(0), True)
                    myDS.Relations.Add(rel)
                    rel.Nested = True
                End If
            Next

            theXml = myDS.GetXml
            If myDS.Tables.Count > 1 Then
                For i = 1 To myDS.Tables.Count - 1
                    ' Renames every numbered level back to one element name, so "<items2>" becomes
                    ' "<items>" and each nesting depth uses the same tag.
                    theXml = Replace(theXml, "<items" & CStr(i) & ">", "<items>")
                    theXml = Replace(theXml, "</items" & CStr(i) & ">", "</items>")
                Next
            End If
            ' With no tables at all, Xml2 keeps its previous document and visibility.
            If myDS.Tables.Count > 0 Then
                xmldoc.LoadXml(theXml)
                Xml2.Document = xmldoc
                Xml2.Visible = True
            End If

        Catch
            Throw
        End Try


    End Sub

#End Region

#Region "Generate Report"

    Private Sub ProcGenerateRpt(ByVal StrReportPath As String)
        Try
            ' JavaScriptStringEncode escapes quotes and backslashes so the path cannot break out
            ' of the single-quoted window.open argument.
            StrReportPath = HttpUtility.JavaScriptStringEncode(StrReportPath)

            Dim strGenerateWorksheet As String
            ' Every report opens in the window named OpenReport, so a later report loads into the
            ' same browser window rather than a new one.
            strGenerateWorksheet = "<script language='javascript'>" & "window.open('" & StrReportPath & "','OpenReport','width=450,height=400,menubar=yes,resizable=yes,status=no,location=no,titlebar=no,scrollbars=yes,modal=yes')" & "</script>"
            RegisterStartupScript("OpenReport", strGenerateWorksheet)

        Catch
            Throw
        End Try
    End Sub

#End Region


#End Region

End Class
End Namespace
