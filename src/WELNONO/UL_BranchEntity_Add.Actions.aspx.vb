Imports System
Imports System.Data
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Web.UI.WebControls
Imports System.Xml
Imports System.Web
Imports System.Web.UI.HtmlControls
Imports OM
Imports Components
Namespace WELNONO
Partial Public Class UL_BranchEntity_Add
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Fills the page header. Menu id, screen id and menu path come from positions 1 to 3 of
    ''' HdnPageQryStrVal, and bank, branch, company, product, user and role come from session.
    ''' </summary>
    Private Sub ProcAsgnEntValues()
        Try
            HdnMenuID.Value = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1)
            HdnScreenID.Value = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 2)
            tdMenuPath.InnerText = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 3)

            ' The & operator treats a missing session value as an empty string. With no bank name
            ' and branch "BR1", the cell shows "-BR1".
            tdBankName.InnerText = Session("evBnkName") & "-" & Session("evBrName")
            LBLCmpName.Text = Session("evCmpName")
            tdPrdDesc.InnerText = Session("evPrdDesc")
            sbUsrPnl.InnerText = Session("evUsrId") & "[" & Session("evJobRole") & "]"
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Saves the record as a draft. On success it marks both key and non-key fields for clearing,
    ''' stores "-1" in HdnErrMsgTxt and shows message code "F".
    ''' </summary>
    Private Sub ProcDraftAction()
        Try
            Dim RetVal
            RetVal = FnSaveValues()
            If Not RetVal = "-1" Then
                FnShowMsgPage(Me.ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                ' Each call prepends to whatever the field already holds. ToolTxt "F" and an
                ' existing "X" give "F#X".
                Me.HdnDynTlBrChange.Value = Me.ToolTxt.Value & "#" & Me.HdnDynTlBrChange.Value
                ' With both flags True, the next ProcClearAction empties the key and the non-key
                ' controls.
                Me.ViewState("ClrKeyFlds") = True
                Me.ViewState("ClrNonKeyFlds") = True

                Me.HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("F", True)
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Loads history values. It leaves both clear flags False so the fetched values stay on screen,
    ''' shows non-key fields with a first argument of False, and asks for focus on txtGetIt.
    ''' </summary>
    Private Sub ProcGetHistoryAction()
        Try
            Dim RetVal As Object
            RetVal = FnGetHistoryValues()
            ' RetVal is an Object, so this comparison is late bound and works the same way as the
            ' Not ... = "-1" form used elsewhere.
            If RetVal <> "-1" Then
                FnShowMsgPage(Me.ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                Me.HdnDynTlBrChange.Value = Me.ToolTxt.Value & "#" & Me.HdnDynTlBrChange.Value
                Me.ViewState("ClrKeyFlds") = False
                Me.ViewState("ClrNonKeyFlds") = False
                FnShowNonKeyFlds(False, True)
                FnEnableBtnCtls(True)
                SetFocus("txtGetIt")
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Works like ProcGetHistoryAction but shows non-key fields with a first argument of True and
    ''' registers no focus script.
    ''' </summary>
    Private Sub ProcGetDraftAction()
        Try
            Dim RetVal
            RetVal = FnGetDraftValues()
            If RetVal <> "-1" Then
                FnShowMsgPage(Me.ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                Me.HdnDynTlBrChange.Value = Me.ToolTxt.Value & "#" & Me.HdnDynTlBrChange.Value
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
    ''' Loads unauthorised values for display. It keeps the fields, disables the key and sub-key
    ''' controls, leaves the buttons enabled and asks for focus on txtGetIt.
    ''' </summary>
    Private Sub ProcGetUnauthorised()
        Try
            Dim RetVal
            RetVal = FnGetUnauthorised()
            If RetVal <> "-1" Then
                FnShowMsgPage(Me.ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                Me.HdnDynTlBrChange.Value = Me.ToolTxt.Value & "#" & Me.HdnDynTlBrChange.Value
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
    ''' Approval runs the same FnSaveValues call as the draft save. It differs only in sending
    ''' message code "AP".
    ''' </summary>
    Private Sub ProcApprovalAction()
        Try
            Dim RetVal
            RetVal = FnSaveValues()
            If Not RetVal = "-1" Then
                FnShowMsgPage(Me.ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                Me.HdnDynTlBrChange.Value = Me.ToolTxt.Value & "#" & Me.HdnDynTlBrChange.Value
                Me.ViewState("ClrKeyFlds") = True
                Me.ViewState("ClrNonKeyFlds") = True
                Me.HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("AP", True)
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Same save-and-clear flow as the approval, ending with message code "R".
    ''' </summary>
    Private Sub ProcRejectAction()
        Try
            Dim RetVal
            RetVal = FnSaveValues()
            If Not RetVal = "-1" Then
                FnShowMsgPage(Me.ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                Me.HdnDynTlBrChange.Value = Me.ToolTxt.Value & "#" & Me.HdnDynTlBrChange.Value
                Me.ViewState("ClrKeyFlds") = True
                Me.ViewState("ClrNonKeyFlds") = True
                Me.HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("R", True)
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Same save-and-clear flow as the approval, ending with message code "CN".
    ''' </summary>
    Private Sub ProcConfirmAction()
        Try
            Dim RetVal
            RetVal = FnSaveValues()
            If Not RetVal = "-1" Then
                FnShowMsgPage(Me.ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                Me.HdnDynTlBrChange.Value = Me.ToolTxt.Value & "#" & Me.HdnDynTlBrChange.Value
                Me.ViewState("ClrKeyFlds") = True
                Me.ViewState("ClrNonKeyFlds") = True
                Me.HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("CN", True)
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Execute neither reloads the controls nor changes the clear flags. On success it only records
    ''' "-1" and shows code "E".
    ''' </summary>
    Private Sub ProcExecuteAction()
        Try
            Dim RetVal
            RetVal = FnExecuteValues()
            If Not RetVal = "-1" Then
                FnShowMsgPage(Me.ToolTxt.Value.Trim, False)
            Else
                Me.HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("E", True)
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Runs the print routine. On success it opens the report named in the URL column of the first
    ''' TBLCONTROLDEF row in dsFlds.
    ''' </summary>
    Private Sub ProcPrintAction()
        Try
            Dim RetVal
            RetVal = FnPrintValues()
            If Not RetVal = "-1" Then
                FnShowMsgPage(Me.ToolTxt.Value.Trim, False)
            Else
                '----------------Call Report for Documentation Creation------------
                'Call Report for Print Out
                Dim drAry As DataRow = dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                ' An empty TBLCONTROLDEF makes Rows(0) throw, and the Catch rethrows that error.
                ProcGenerateRpt(drAry("URL"))
                drAry = Nothing
                FnFocusToFirstCtl()

                '----------------End Call Report for Documentation Creation------------
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Delete reloads the controls but leaves both clear flags as the earlier action set them, then
    ''' shows code "D".
    ''' </summary>
    Private Sub ProcDeleteAction()
        Try
            Dim RetVal
            RetVal = FnDeleteValues()
            If Not RetVal = "-1" Then
                FnShowMsgPage(Me.ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                Me.HdnDynTlBrChange.Value = Me.ToolTxt.Value & "#" & Me.HdnDynTlBrChange.Value
                Me.HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("D", True)
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Resets the page to its empty state. It blanks the status bar cells and their matching
    ''' columns, hides the child menu, drops the focus and task-group state, then clears controls,
    ''' dataset and keys. Parent frame controls are cleared only when this is not a child page.
    ''' </summary>
    Private Sub ProcCancelAction()
        Try
            If Not Me.IsChildPage Then
                FnClearParentFrmCtls()
                FnClearParentFrmKeyCtls()
            End If

            Me.sbRecStatus.InnerText = ""
            Me.sbRecModifiedStatus.InnerText = ""
            Me.sbModifiedBy.InnerText = ""
            Me.sbModifiedDate.InnerText = ""

            ' The status bar cells and the stored columns are blanked as pairs so the two stay in
            ' step.
            FnChangeColValues("evRecStatus", "", False)
            FnChangeColValues("evRecModifiedStatus", "", False)
            FnChangeColValues("evModifiedBy", "", False)
            FnChangeColValues("evModifiedDate", "", False)
            Me.Xml2.Visible = False

            Me.ViewState("ClrKeyFlds") = True
            Me.ViewState("ClrNonKeyFlds") = True
            Me.ViewState("FocusToCtrl") = Nothing
            ' The session key is the screen id plus "PrntTlBarAXN". For screen "S01" that is
            ' "S01PrntTlBarAXN", so only this screen's entry is reset.
            Session(FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN") = Nothing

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
    ''' Clears controls according to the flags that earlier actions set. Key fields are handled
    ''' before non-key fields, and the dataset is cleared whatever the flags say.
    ''' </summary>
    Private Sub ProcClearAction()
        Try
            ' The flags are compared through late binding, so a flag that was never set does not
            ' count as True and leaves its fields alone.
            If Me.ViewState("ClrKeyFlds") = True Then
                FnClearKeyCtls()
                If Not Me.IsChildPage Then FnClearParentFrmKeyCtls()
                ' A focus script already registered in this response, such as
                ' SetFocus("txtGetIt"), is kept, and no first-control focus is added.
                If Not IsStartupScriptRegistered("focus") Then
                    FnFocusToFirstKCtl()
                End If
            End If

            If Me.ViewState("ClrNonKeyFlds") = True Then
                FnClearCtls()
                If Not Me.IsChildPage Then FnClearParentFrmCtls()
                If Not IsStartupScriptRegistered("focus") Then FnFocusToFirstCtl()
            End If
            FnClearDataset()
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Loads a record for editing. It keeps the fields, shows the non-key fields, enables the
    ''' buttons, and disables every control again when HDNDisableAll is "Y".
    ''' </summary>
    Private Sub ProcEditAction()
        Try
            Dim RetVal
            RetVal = FnRetValues()
            If Not RetVal = "-1" Then
                FnShowMsgPage(Me.ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                ' The value is read from the columns that FnRetriveFromDs has just loaded.
                If FnRtnColValue("evRecModifiedStatus") = "Y" Then
                    'History Deleted Earlier,Clear and add New one
                    Me.HdnDynTlBrChange.Value = Me.ToolTxt.Value & "#D|Y:" & Me.HdnDynTlBrChange.Value
                Else
                    Me.HdnDynTlBrChange.Value = Me.ToolTxt.Value & "#" & Me.HdnDynTlBrChange.Value
                End If
                Me.ViewState("ClrKeyFlds") = False
                Me.ViewState("ClrNonKeyFlds") = False
                FnShowNonKeyFlds(True, True)
                FnEnableBtnCtls(True)
                ' This check runs after FnShowNonKeyFlds and FnEnableBtnCtls, so a read-only
                ' record ends up disabled no matter what those calls set.
                If Me.HDNDisableAll.Value = "Y" Then
                    FnEnableCtls(False)
                    FnEnableSubCtls(False)
                End If
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Prepares a new record. Controls are emptied before the reload. Keys are kept because
    ''' ClrKeyFlds is False, and non-key fields are marked for the next clear.
    ''' </summary>
    Private Sub ProcAddAction()
        Try
            Dim retVal
            retVal = FnRetValues()
            If Not retVal = "-1" Then
                FnShowMsgPage(Me.ToolTxt.Value.Trim, False)
            Else
                If Not Me.IsChildPage Then FnClearParentFrmCtls()


                FnClearCtls()
                FnRetriveFromDs()
                Me.HdnDynTlBrChange.Value = Me.ToolTxt.Value & "#" & Me.HdnDynTlBrChange.Value
                Me.ViewState("ClrKeyFlds") = False
                Me.ViewState("ClrNonKeyFlds") = True
                FnShowNonKeyFlds(True, True)
                FnEnableBtnCtls(True)
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Opens the main page for the current entry. It stores entity columns and dataset fields, then
    ''' redirects with the menu, screen, path, access and screen type values.
    ''' </summary>
    Private Sub ProcMainPgOpenAction()
        Try
            ' In VB.NET a shared As clause makes all four variables String.
            Dim CMenuId, CScrId, CMpt, CAcr As String
            CMenuId = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1)
            CScrId = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 2)
            CMpt = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 3)
            CAcr = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 4)

            Dim RetStatus As Object = FnRetValues()
            ' On failure, DoLdCMenu is set to "N" and the method returns without redirecting.
            If RetStatus <> "-1" Then
                FnShowMsgPage(Me.ToolTxt.Value.Trim, False)
                Me.ViewState("DoLdCMenu") = "N"
                Exit Sub
            Else
                ' The storage steps run before the redirect is issued. Because Redirect is called
                ' with endResponse False, the current request keeps running after it.
                AsgnEntColintoStorage()
                AsgnDsfldsintoSession()
                Me.ViewState("DoLdCMenu") = "Y"
                If Me.IsChildPage Then
                    ' Only the menu path is URL-encoded. Path "Main > Branch" goes out as
                    ' "Main+%3e+Branch", and CHILD=YES is added only for a child page.
                    Response.Redirect(StrOpenPageName & "?ACR=" & CAcr & "&MID=" & CMenuId & "&SCR=" & CScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(CMpt) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                Else
                    Response.Redirect(StrOpenPageName & "?ACR=" & CAcr & "&MID=" & CMenuId & "&SCR=" & CScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(CMpt) & "&SCRTYP=" & StrScrType, False)
                End If
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Opens the page in view mode. It forces toolbar code "V", rebuilds the client toolbar, loads
    ''' the values, then disables all entry controls and leaves only the buttons enabled.
    ''' </summary>
    Private Sub ProcViewPgOpenAction()
        Try
            Me.ToolTxt.Value = "V"
            FnChangeToPreTBAction()
            FnRetriveFromDs()
            Me.HdnDynTlBrChange.Value = Me.ToolTxt.Value & "#" & Me.HdnDynTlBrChange.Value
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
    ''' Chooses the screen type for the client toolbar. A stored ViewState value comes first, then
    ''' "Y" when the page has a child page, otherwise "N". The choice is saved in HdnScrType and
    ''' passed to objTB.Build and objTB.fnChangeTBBtn.
    ''' </summary>
    Private Sub FnChangeToPreTBAction()
        Try
            Dim StrScript As String
            Dim StrScrptType As String

            ' VB compares a String with Nothing as an empty string, so a stored "" counts as unset
            ' and falls through to the child-page test.
            If Me.ViewState("ScrType") <> Nothing Then
                StrScrptType = Me.ViewState("ScrType")
            ElseIf blnHasChildPage = True Then
                StrScrptType = "Y"
            Else
                StrScrptType = "N"
            End If

            Me.HdnScrType.Value = Trim(StrScrptType)
            StrScript = "<SCRIPT language='javascript'>objTB.Build('" & Trim(StrScrptType) & "');objTB.fnChangeTBBtn('" & Trim(StrScrptType) & "');</SCRIPT>"
            Me.RegisterStartupScript("ChangeToPreTBAction", StrScript)
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Registers a script that focuses the named element only when it is not disabled. ASP.NET
    ''' keeps just the first script registered under one key, so the first focus request in a
    ''' response wins.
    ''' </summary>
    Private Sub SetFocus(ByVal ctrl As String)
        Try
            Dim strFocus As String
            strFocus = "<SCRIPT language='javascript'>if (document.getElementById('" & ctrl & "').disabled == false){document.getElementById('" & ctrl & "').focus()};</SCRIPT>"
            Me.RegisterStartupScript("focus", strFocus)
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Wraps the given script text in a script tag. The two keys let a task script and a default
    ''' task script both appear in one response, each at most once.
    ''' </summary>
    Private Sub ProcRegStartOMTask(ByVal strTaskGroup As String, Optional ByVal IsFromPB As Boolean = False)
        Try
            Dim strFocus As String

            strFocus = "<SCRIPT language='javascript'>" & strTaskGroup & "</SCRIPT>"

            If IsFromPB = False Then
                Me.RegisterStartupScript("OMTask", strFocus)
            Else
                Me.RegisterStartupScript("DefaultOMTask", strFocus)
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Blanks the control settings in every TBLOMTASK row but keeps the rows themselves. An empty
    ''' table loops zero times.
    ''' </summary>
    Private Sub ProcClearOMTaskDS(ByRef dsFlds As DataSet)
        Try
            Dim iCount As Integer
            For iCount = 0 To dsFlds.Tables("TBLOMTASK").Rows.Count - 1
                Dim dsrow As DataRow = dsFlds.Tables("TBLOMTASK").Rows(iCount)
                dsrow("CTLID") = ""
                dsrow("ENABLE") = ""
                dsrow("VISIBLE") = ""
                dsrow("READONLY") = ""
                dsrow("ROWHIDE") = ""
                dsrow("CLEARCTL") = ""
                dsrow("FOCUSTOCTRL") = ""
                dsrow = Nothing
            Next
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Copies caption values from the view into the XML document. Each row's Name loses the control
    ''' prefix, the matching DETAIL/Table node is found by PageCtlName, and its first PageCtlCaption
    ''' is set to the row's Value.
    ''' </summary>
    Private Sub ProcAsgnCaptn(ByRef xmlDoc As XmlDocument, ByVal DView As DataView)
        Dim strCtrlPrefix As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
        Try
            Dim iCount As Integer
            Dim strXpath As String
            Dim IsNode As XmlNode
            Dim NodeList As XmlNodeList

            For iCount = 0 To DView.Count - 1
                ' Mid starts after the prefix and one more character. With prefix "M12" (length
                ' 3), "M12_BrName" is read from position 5 and gives "BrName".
                strXpath = "DETAIL/Table[PageCtlName='" & Mid(DView(iCount)("Name"), strCtrlPrefix.Length + 2) & "']/PageCtlName"
                IsNode = xmlDoc.SelectSingleNode(strXpath)
                ' Rows with no matching node, or with no PageCtlCaption under the node, are
                ' skipped without error.
                If Not IsNothing(IsNode) Then
                    NodeList = IsNode.ParentNode.SelectNodes("PageCtlCaption")
                    If NodeList.Count > 0 Then
                        NodeList.Item(0).InnerText = DView(iCount)("Value")
                    End If
                End If
            Next
        Catch
            Throw
        End Try
    End Sub

    ' **********************************************************************************
    '   Date     : 05-March-2005
    '   DCR No   : OBBEVIA-BSDCR-26-03024
    '   Function : ProcChildMenu
    '   Comments : Procedure to set enb unb option
    ' **********************************************************************************
    Private Sub ProcChildMenu(ByVal StrToolTxt As String)
        ' Builds the child menu tree for the toolbar action. The menu dataset is fetched, tables
        ' are renamed and chained with nested relations so GetXml writes child rows inside their
        ' parents, every level's tag becomes "items", and the result is bound to Xml2.
        Try
            Dim dsOMFlds As New DataSet
            Dim dRelation1 As DataRelation
            Dim count As Integer
            Dim strTreeXml As String
            Dim xmlDocTree As XmlDocument = New XmlDocument
            Dim strScreenid As String

            ' A non-empty MID query string wins over position 1 of HdnPageQryStrVal.
            If Not Request.QueryString("MID") = "" Then
                strScreenid = Request.QueryString("MID")
            Else
                strScreenid = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1)
            End If
            ' The first argument joins user id, screen id, today's date in Global_asax.DateFormat,
            ' two spaces and the time of day.
            dsOMFlds = ObjOmMgr.FnGetChildMnuDetl(Session("evUsrId") + FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 2) + Format(Now.Date, Global_asax.DateFormat) + "  " + Now.TimeOfDay.ToString, StrToolTxt, Session("evUsrId"), strScreenid, Session("evJobRole"))
            dsOMFlds.DataSetName = "menubars"
            If dsOMFlds.Tables.Count > 0 Then
                dsOMFlds.Tables(0).TableName = "menus"
                ' A first column named "Exit" hides the menu and stops. So does a second table
                ' with no rows, checked next.
                If dsOMFlds.Tables(0).Columns(0).ColumnName = "Exit" Then
                    Xml2.Visible = False
                    Exit Sub
                End If
            End If
            If dsOMFlds.Tables.Count > 1 Then
                If dsOMFlds.Tables(1).Rows.Count = 0 Then
                    Xml2.Visible = False
                    Exit Sub
                End If
                dsOMFlds.Tables(1).TableName = "items"
                ' Links column 0 of "menus" to column 0 of the first item table. With
                ' createConstraints True, duplicate values in the parent column throw, and the
                ' Catch rethrows.
                dRelation1 = New DataRelation("items", dsOMFlds.Tables(0).Columns(0), dsOMFlds.Tables(1).Columns(0), True)
                dsOMFlds.Relations.Add(dRelation1)
                dRelation1.Nested = True
            End If

            ' The table that was just named "items" is renamed here. With three tables the names
            ' become menus, items1 and items2, and relations "items" (menus to items1) and
            ' "items1" (items1 column 1 to items2 column 0) are added.
            For count = 1 To dsOMFlds.Tables.Count - 1
                dsOMFlds.Tables(count).TableName = "items" & count
                ' The last table gets no outgoing relation, so a two-table dataset gets only the
                ' first relation.
                If count + 1 <= dsOMFlds.Tables.Count - 1 Then
                    dRelation1 = New DataRelation("items" & count, dsOMFlds.Tables(count).Columns(1), dsOMFlds.Tables(count + 1).Columns(0), True)
                    dsOMFlds.Relations.Add(dRelation1)
                    dRelation1.Nested = True
                End If
            Next
            strTreeXml = dsOMFlds.GetXml

            ' Every numbered tag goes back to "items". For example "<items2>" becomes "<items>",
            ' so each level uses the same element name. The closing ">" keeps "<items1>" from
            ' matching "<items10>".
            If dsOMFlds.Tables.Count > 1 Then
                For count = 1 To dsOMFlds.Tables.Count - 1
                    strTreeXml = Replace(strTreeXml, "<items" & count & ">", "<items>")
                    strTreeXml = Replace(strTreeXml, "</items" & count & ">", "</items>")
                Next
            End If

            ' A dataset with no tables leaves Xml2 as it was.
            If dsOMFlds.Tables.Count > 0 Then
                xmlDocTree.LoadXml(strTreeXml)
                Xml2.Document = xmlDocTree
                Xml2.Visible = True
            End If

        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Opens the report in a browser window through a startup script.
    ''' </summary>
    Private Sub ProcGenerateRpt(ByVal StrReportPath As String)

        Try
            Dim StrClntScript As String
            ' Doubling backslashes keeps the path intact inside the JavaScript string.
            ' "C:\rpt\a.aspx" is written as "C:\\rpt\\a.aspx" and read back with single
            ' backslashes.
            StrReportPath = StrReportPath.Replace("\", "\\")
            ' The window is named "OpenReport", so a later print reuses that same browser window.
            StrClntScript = "<script language='javascript'>window.open('" & StrReportPath & "','OpenReport','width=450,height=400,menubar=yes,resizable=yes,status=no,location=no,titlebar=no,scrollbars=yes,modal=yes')</script>"
            Me.RegisterStartupScript("OpenReport", StrClntScript)
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Sets each field label through FnAsgnCaptn. Each call passes the XML document, a default
    ''' English caption, the control key, and a resource text looked up by screen prefix, "_" and
    ''' key in language strlang.
    ''' </summary>
    Private Sub ProcAsgnValToCaptn(ByRef xmlDoc As XmlDocument)
        Try
            Dim strGetId As String
            strGetId = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1)
            Me.LTXTPGCaption.Text = FnAsgnCaptn(xmlDoc, "Branch Entity", "PGCaption", objTdll.FNReadResource(strGetId & "_PGCaption", strlang, "CAPTION"))
            Me.LTTDDtofBegin_TEXT.Text = FnAsgnCaptn(xmlDoc, "Date of Begin", "DtofBegin", objTdll.FNReadResource(strGetId & "_DtofBegin", strlang, "CAPTION"))
            Me.LCBOBrLCy.Text = FnAsgnCaptn(xmlDoc, "Branch LCy", "BrLCy", objTdll.FNReadResource(strGetId & "_BrLCy", strlang, "CAPTION"))
            Me.LTXTBrMICR.Text = FnAsgnCaptn(xmlDoc, "Branch MICR", "BrMICR", objTdll.FNReadResource(strGetId & "_BrMICR", strlang, "CAPTION"))
            Me.LTXTStatutoryId.Text = FnAsgnCaptn(xmlDoc, "Statutory ID", "StatutoryId", objTdll.FNReadResource(strGetId & "_StatutoryId", strlang, "CAPTION"))
            Me.LTXTAlterBrId.Text = FnAsgnCaptn(xmlDoc, "Alter Branch ID", "AlterBrId", objTdll.FNReadResource(strGetId & "_AlterBrId", strlang, "CAPTION"))
            Me.LTxtGlhead.Text = FnAsgnCaptn(xmlDoc, "GLHead ID", "Glhead", objTdll.FNReadResource(strGetId & "_GLHead", strlang, "CAPTION"))
            Me.LTXTBrRefCode.Text = FnAsgnCaptn(xmlDoc, "Branch Reference Code", "BrRefCode", objTdll.FNReadResource(strGetId & "_BrRefCode", strlang, "CAPTION"))
            Me.LTXTBrLimit.Text = FnAsgnCaptn(xmlDoc, "Branch Limit", "BrLimit", objTdll.FNReadResource(strGetId & "_BrLimit", strlang, "CAPTION"))
            Me.LADDADDRESS.Text = FnAsgnCaptn(xmlDoc, "Address", "ADDRESS", objTdll.FNReadResource(strGetId & "_ADDRESS", strlang, "CAPTION"))
            Me.LTXTDesignation.Text = FnAsgnCaptn(xmlDoc, "Designation", "Designation", objTdll.FNReadResource(strGetId & "_Designation", strlang, "CAPTION"))
            Me.LCBOStatFlg.Text = FnAsgnCaptn(xmlDoc, "StatFlg", "StatFlg", objTdll.FNReadResource(strGetId & "_StatFlg", strlang, "CAPTION"))
            Me.LTXTBrId.Text = FnAsgnCaptn(xmlDoc, "Branch ID", "BrId", objTdll.FNReadResource(strGetId & "_BrId", strlang, "CAPTION"))
            Me.LTXTHLevel.Text = FnAsgnCaptn(xmlDoc, "High Level", "HLevel", objTdll.FNReadResource(strGetId & "_HLevel", strlang, "CAPTION"))
            Me.LCBOLowLevel.Text = FnAsgnCaptn(xmlDoc, "Low Level", "LowLevel", objTdll.FNReadResource(strGetId & "_LowLevel", strlang, "CAPTION"))
            Me.LTXTBrManager.Text = FnAsgnCaptn(xmlDoc, "Branch Manager", "BrManager", objTdll.FNReadResource(strGetId & "_BrManager", strlang, "CAPTION"))
            Me.LCBOGrade.Text = FnAsgnCaptn(xmlDoc, "Grade", "Grade", objTdll.FNReadResource(strGetId & "_Grade", strlang, "CAPTION"))
            Me.LCBOTBAType.Text = FnAsgnCaptn(xmlDoc, "TBA Type", "TBAType", objTdll.FNReadResource(strGetId & "_TBAType", strlang, "CAPTION"))
            Me.LCBOIsParent.Text = FnAsgnCaptn(xmlDoc, "IsParent", "IsParent", objTdll.FNReadResource(strGetId & "_IsParent", strlang, "CAPTION"))
            Me.LTXTBrName.Text = FnAsgnCaptn(xmlDoc, "Branch Name", "BrName", objTdll.FNReadResource(strGetId & "_BrName", strlang, "CAPTION"))
            Me.LCBOBrType.Text = FnAsgnCaptn(xmlDoc, "Branch Type", "BrType", objTdll.FNReadResource(strGetId & "_BrType", strlang, "CAPTION"))
            Me.LCBOCategory.Text = FnAsgnCaptn(xmlDoc, "Category", "Category", objTdll.FNReadResource(strGetId & "_Category", strlang, "CAPTION"))
        Catch
            Throw
        End Try
    End Sub

End Class
End Namespace
