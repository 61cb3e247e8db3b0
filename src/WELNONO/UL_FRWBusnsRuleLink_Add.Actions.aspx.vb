' Handles the toolbar actions of the business-rule-link add page (cancel, clear, edit, add,
' main-page open and view), plus helpers that emit client script, build the child menu and fill
' captions. Each action resets or loads controls and sets the ViewState flags ClrKeyFlds and
' ClrNonKeyFlds. ProcClearAction later reads those flags to decide which controls to wipe. Edit,
' add and main-page open first call FnRetValues; on any result other than "-1" they show a message
' page and stop. The helpers register startup scripts under fixed keys such as "focus", which the
' clear action checks before setting focus again.
Imports System.Configuration.ConfigurationSettings
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web.UI
Imports System.Web.HttpContext
Imports System.Web.HttpResponse
Imports System.Web.HttpServerUtility
Imports System.Web.HttpApplication
Imports System.Web.SessionState
Imports System.Web.Caching
Imports System.Xml
Imports System.Data
Imports System.Web.Configuration
Imports OM_SysAdmin


Namespace WELNONO
Partial Public Class UL_FRWBusnsRuleLink_Add
    Inherits System.Web.UI.Page

#Region " Action Procedures "
    ' code to set the values of parent fields on Cancel action

    'Function:- Set the values of control for Cancel Action

    Private Sub ProcCancelAction()
        ' Parent form fields are cleared only when this page is not a child page; the status
        ' labels and their matching column values are then blanked and the child menu is hidden.
        Try
            If IsChildPage = False Then
                FnClearParentFrmCtls() 'Function to clear Parent Form controls if present
                FnClearParentFrmKeyCtls() 'Function to clear Parent Form Key controls if present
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
            ' With both flags True, a later ProcClearAction clears key and non-key controls alike.
            ViewState("ClrKeyFlds") = True
            ViewState("ClrNonKeyFlds") = True
            ViewState("FocusToCtrl") = Nothing
            ' The session key is the screen id segment (segment 2 of HdnPageQryStrVal) followed by
            ' "PrntTlBarAXN", so only this screen's stored parent toolbar action is dropped.
            Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + "PrntTlBarAXN") = Nothing
            ViewState("OMTaskGroup") = Nothing
            FnChangeColValues("evTaskName", "", False)
            FnClearCtls()
            FnClearDataset()
            FnClearKeyCtls()
            FnShowNonKeyFlds(False, True)
        Catch
            Throw
        End Try

    End Sub

    'Function:- Set the values of control for Clear Action

    Private Sub ProcClearAction()
        Try
            ' Cancel sets both flags True, edit and view set both False, and add sets only
            ' ClrNonKeyFlds True, so after an add the key values typed by the user survive a
            ' clear.
            If ViewState("ClrKeyFlds") = True Then
                FnClearKeyCtls() 'Function to clear Key Controls
                If IsChildPage = False Then
                    FnClearParentFrmKeyCtls() 'Function to clear Parent Form Key controls if present
                End If
                ' Focus is set only if no script under the "focus" key is registered yet, so an
                ' earlier registration in this request takes precedence.
                If Not IsStartupScriptRegistered("focus") Then
                    FnFocusToFirstKCtl() 'Function to set focus to 1st control
                End If
            End If
            If ViewState("ClrNonKeyFlds") = True Then
                FnClearCtls()
                If IsChildPage = False Then
                    FnClearParentFrmCtls() 'Function to clear Parent Form controls if present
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

    'Function:- Set the values of control for Edit Action

    Private Sub ProcEditAction()
        Try
            ' FnRetValues signals success with "-1"; any other value shows a message page for the
            ' trimmed tool code and leaves the controls untouched.
            Dim objReturnVal As Object = FnRetValues()
            If objReturnVal <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            End If
            FnRetriveFromDs()
            ' The toolbar change string is the tool code, "#", then the previous value, with
            ' "D|Y:" inserted when the record is flagged modified. For example, code "E" and
            ' previous "X" give "E#D|Y:X", or "E#X" when not modified.
            If FnRtnColValue("evRecModifiedStatus") = "Y" Then
                HdnDynTlBrChange.Value = ToolTxt.Value & "#D|Y:" & HdnDynTlBrChange.Value
            Else
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
            End If

            ' Edit keeps both key and non-key fields on the next clear.
            ViewState("ClrKeyFlds") = False
            ViewState("ClrNonKeyFlds") = False
            FnShowNonKeyFlds(True, True)
            FnEnableBtnCtls(True)
            ' When HDNDisableAll is "Y", the form is made read-only after loading, even in edit
            ' mode.
            If HDNDisableAll.Value = "Y" Then
                FnEnableCtls(False)
                FnEnableSubCtls(False)
            End If
        Catch
            Throw
        End Try

    End Sub

    'Function:- Set the values of control for Add Action

    Private Sub ProcAddAction()
        Try
            Dim objReturnVal As Object = FnRetValues()
            If objReturnVal <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            End If
            ' Add clears the parent form (non-child pages only) and this page's controls before
            ' reading from the dataset.
            If Not IsChildPage Then
                FnClearParentFrmCtls()
            End If

            FnClearCtls()
            FnRetriveFromDs()
            HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
            ViewState("ClrKeyFlds") = False
            ViewState("ClrNonKeyFlds") = True
            FnShowNonKeyFlds(True, True)
            FnEnableBtnCtls(True)
        Catch
            Throw
        End Try
    End Sub

    'Function:- Set the values of control for Main Page Open Action

    Private Sub ProcMainPgOpenAction()
        Try
            ' HdnPageQryStrVal holds positional segments; segments 1 to 4 are passed on as MID,
            ' SCR, MPT and ACR.
            Dim strMPgId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            Dim strScrId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            Dim strMPT As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            Dim strACR As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
            Dim objReturnVal As Object = FnRetValues()
            If objReturnVal <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                ViewState("DoLdCMenu") = "N"
                Exit Sub
            End If
            ' The entity columns and dataset fields are stored in session state before leaving the
            ' page.
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()
            ViewState("DoLdCMenu") = "Y"
            If IsChildPage Then
                ' Redirect with False does not end the response, so the rest of the page lifecycle
                ' still runs. Only MPT is URL-encoded, and child pages add CHILD=YES.
                Response.Redirect(StrOpenPageName & "?ACR=" & strACR & "&MID=" & strMPgId & "&SCR=" & strScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPT) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
            Else
                Response.Redirect(StrOpenPageName & "?ACR=" & strACR & "&MID=" & strMPgId & "&SCR=" & strScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPT) & "&SCRTYP=" & StrScrType, False)
            End If

        Catch
            Throw
        End Try

    End Sub

    'Function:- Set the values of control for View 

    Private Sub ProcViewPgOpenAction()
        Try
            ' View forces the tool code to "V" before rebuilding the toolbar, so the change string
            ' below starts with "V#".
            ToolTxt.Value = "V"
            FnChangeToPreTBAction()

            FnRetriveFromDs()
            HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
            ViewState("ClrKeyFlds") = False
            ViewState("ClrNonKeyFlds") = False
            ' All inputs and sub-controls are disabled while the buttons stay enabled; focus goes
            ' to txtGetIt if that control is not disabled.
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

#Region " Other Procedures "
    ' function to change toolbar to view mode

    Private Sub FnChangeToPreTBAction()
        Dim strScript As String
        Dim strSType As String
        Try
            ' The screen type comes from ViewState when set; otherwise it is "Y" if the page has a
            ' child page and "N" if not. The same value is stored in HdnScrType and passed to both
            ' objTB.Build and objTB.fnChangeTBBtn in the browser.
            If ViewState("ScrType") <> Nothing Then
                strSType = CStr(ViewState("ScrType"))
            ElseIf blnHasChildPage Then
                strSType = "Y"
            Else
                strSType = "N"
            End If
            HdnScrType.Value = Trim(strSType)
            strScript = "<SCRIPT language='javascript'>objTB.Build('" & Trim(strSType) & "');objTB.fnChangeTBBtn('" & Trim(strSType) & "');</SCRIPT>"
            RegisterStartupScript("ChangeToPreTBAction", strScript)
        Catch
            Throw
        End Try
    End Sub
    'Code to register script file for setting focus
    Private Sub SetFocus(ByVal ctrl As String)
        Try
            Dim strScript As String
            ' The script focuses the control only when it is not disabled. It is registered under
            ' the "focus" key, and a second registration with the same key in one request is
            ' ignored.
            strScript = "<SCRIPT language='javascript'>" & _
                        "if (document.getElementById('" & ctrl & "').disabled == false){" & _
                        "document.getElementById('" & ctrl & "').focus()};</SCRIPT>"
            RegisterStartupScript("focus", strScript)
        Catch
            Throw
        End Try
    End Sub
    'proc to register task group

    Private Sub ProcRegStartOMTask(ByVal strTaskGroup As String, Optional ByVal IsFromPB As Boolean = False)
        Try

            ' The task group text is placed verbatim inside a script block. Page-button calls use
            ' "DefaultOMTask" and other calls use "OMTask", so both scripts can appear in one
            ' response.
            Dim StrScript As String = "<SCRIPT language='javascript'>" & strTaskGroup & "</SCRIPT>"
            If IsFromPB = False Then
                RegisterStartupScript("OMTask", StrScript)
            Else
                RegisterStartupScript("DefaultOMTask", StrScript)
            End If

        Catch
            Throw
        End Try
    End Sub
    Private Sub ProcClearOMTaskDS(ByRef dsFlds As DataSet)
        Try
            Dim intCnt As Integer
            With dsFlds
                ' Seven columns are blanked in every row of TBLOMTASK while the rows themselves
                ' are kept. An empty table leaves nothing to do, and a missing table raises an
                ' error that is rethrown.
                For intCnt = 0 To dsFlds.Tables("TBLOMTASK").Rows.Count - 1
                    With .Tables("TBLOMTASK").Rows(intCnt)
                        .Item("CTLID") = ""
                        .Item("ENABLE") = ""
                        .Item("VISIBLE") = ""
                        .Item("READONLY") = ""
                        .Item("ROWHIDE") = ""
                        .Item("CLEARCTL") = ""
                        .Item("FOCUSTOCTRL") = ""
                    End With

                Next
            End With
        Catch
            Throw
        End Try

    End Sub
    'proc to assign Caption from dataview to xml

    Private Sub ProcAsgnCaptn(ByRef xmlDoc As XmlDocument, ByVal DView As DataView)
        Try

            Dim intCnt As Integer 'To maintain loop counter

            Dim objCtlNodeList As XmlNodeList 'to extract Control Caption from xml
            Dim objCtlNode As XmlNode
            Dim strXpath As String
            Dim StrTemp As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)


            For intCnt = 0 To DView.Count - 1
                ' Each view row's Name carries the main page id plus one separator before the
                ' control name, and Mid from length+2 removes both. For example, page id "ABC" and
                ' name "ABC_BruleId" give "BruleId".
                strXpath = "DETAIL/Table[PageCtlName='" & (Mid(DView(intCnt).Item("Name"), StrTemp.Length + 2)) & "']/PageCtlName"
                objCtlNode = xmlDoc.SelectSingleNode(strXpath)
                ' Names with no matching PageCtlName node are skipped; for a match, the first
                ' PageCtlCaption sibling takes the view row's Value.
                If Not IsNothing(objCtlNode) Then
                    objCtlNodeList = objCtlNode.ParentNode.SelectNodes("PageCtlCaption")
                    If objCtlNodeList.Count > 0 Then
                        objCtlNodeList.Item(0).InnerText = DView(intCnt).Item("Value")
                    End If

                End If

            Next

        Catch
            Throw
        End Try
    End Sub
    'proc to get Child Menu XML

    Private Sub ProcChildMenu(ByVal StrToolTxt As String)
        Try
            Dim dsMenu As New DataSet
            Dim objRelation As DataRelation
            Dim intTotalTables, intI As Integer
            Dim strMnuTranCode As String
            Dim strProcessedXML As String
            Dim xmlDoc As XmlDocument = New XmlDocument()

            ' The query string MID wins; without it, segment 1 of the hidden value is used.
            If Request.QueryString("MID") <> "" Then 'get MID from Page Query string
                strMnuTranCode = Request.QueryString("MID")
            Else
                strMnuTranCode = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            End If

            ' The first argument joins the user id, the screen id segment, today's date in
            ' Global_asax.DateFormat, two spaces and the time of day.
            dsMenu = ObjOmMgr.FnGetChildMnuDetl(Session("evUsrId") + FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Format(Now.Date, Global_asax.DateFormat) + "  " + Now.TimeOfDay.ToString, StrToolTxt, Session("evUsrId"), strMnuTranCode, Session("evJobRole"))
            dsMenu.DataSetName = "menubars"

            If dsMenu.Tables.Count > 0 Then
                dsMenu.Tables(0).TableName = "menus"
                ' A first table whose first column is named "Exit" means there is no menu, so the
                ' XML control is hidden.
                If dsMenu.Tables(0).Columns(0).ColumnName = "Exit" Then
                    Xml2.Visible = False
                    Exit Sub
                End If
            End If
            If dsMenu.Tables.Count > 1 Then
                ' An empty second table also means no menu. Otherwise table 0 column 0 is linked
                ' to table 1 column 0 as a nested relation, so items appear inside their menu in
                ' the XML.
                If dsMenu.Tables(1).Rows.Count = 0 Then
                    Xml2.Visible = False
                    Exit Sub
                End If
                dsMenu.Tables(1).TableName = "items"
                objRelation = New DataRelation("items", dsMenu.Tables(0).Columns(0), dsMenu.Tables(1).Columns(0), True)
                dsMenu.Relations.Add(objRelation)
                objRelation.Nested = True
            End If


            intTotalTables = dsMenu.Tables.Count - 1
            ' Tables 1 to n are renamed items1 to itemsN, and each table's column 1 is chained to
            ' column 0 of the next table as a nested relation, giving one XML level per table.
            For intI = 1 To intTotalTables
                dsMenu.Tables(intI).TableName = "items" & intI

                If intI + 1 <= dsMenu.Tables.Count - 1 Then
                    objRelation = New DataRelation("items" & intI, dsMenu.Tables(intI).Columns(1), dsMenu.Tables(intI + 1).Columns(0), True)
                    dsMenu.Relations.Add(objRelation)
                    objRelation.Nested = True
                End If

            Next

            strProcessedXML = dsMenu.GetXml()

            If dsMenu.Tables.Count > 1 Then
                intTotalTables = dsMenu.Tables.Count - 1
                For intI = 1 To intTotalTables
                    ' The numbered tags are folded back to "<items>" so every nesting level uses
                    ' the same element name. With three tables, items1 and items2 both become
                    ' items.
                    strProcessedXML = Replace(strProcessedXML, "<items" & intI & ">", "<items>")
                    strProcessedXML = Replace(strProcessedXML, "</items" & intI & ">", "</items>")
                Next
            End If

            ' The XML control is bound and shown only when the dataset returned at least one
            ' table.
            If dsMenu.Tables.Count > 0 Then
                xmlDoc.LoadXml(strProcessedXML)
                Xml2.Document = xmlDoc
                Xml2.Visible = True
            End If
        Catch
            Throw
        End Try

    End Sub
    'end of procedure ProcChildMenu

    Private Sub ProcGenerateRpt(ByVal StrReportPath As String)
        Try
            ' Backslashes are doubled so that the path survives as a JavaScript string literal
            ' inside window.open.
            StrReportPath = StrReportPath.Replace("\", "\\")
            Dim StrScript As String = "<script language='javascript'>window.open('" & StrReportPath & "','OpenReport','width=450,height=400,menubar=yes,resizable=yes,status=no,location=no,titlebar=no,scrollbars=yes,modal=yes')</script>"
            RegisterStartupScript("OpenReport", StrScript)
        Catch
            Throw
        End Try

    End Sub

    Private Sub ProcAsgnValToCaptn(ByRef xmlDoc As XmlDocument)
        Try
            Dim strMPgId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            ' Each label gets its caption from FnAsgnCaptn, given the XML document, a control
            ' name, a key, and the resource text looked up by main page id, "_", key and the
            ' current language strlang.
            LTXTPGCaption.Text = FnAsgnCaptn(xmlDoc, "BusinessRulesLink", "PGCaption", objTdll.FNReadResource(strMPgId & "_PGCaption", strlang, "CAPTION"))
            LCBOCallerType.Text = FnAsgnCaptn(xmlDoc, "CallerType", "CallerType", objTdll.FNReadResource(strMPgId & "_CallerType", strlang, "CAPTION"))
            LTXTCallerTypeId.Text = FnAsgnCaptn(xmlDoc, "CallerTypeId", "CallerTypeId", objTdll.FNReadResource(strMPgId & "_CallerTypeId", strlang, "CAPTION"))
            LTXTBruleId.Text = FnAsgnCaptn(xmlDoc, "BruleId", "BruleId", objTdll.FNReadResource(strMPgId & "_BruleId", strlang, "CAPTION"))
            LTXTSuccessAction.Text = FnAsgnCaptn(xmlDoc, "SuccessAction", "SuccessAction", objTdll.FNReadResource(strMPgId & "_SuccessAction", strlang, "CAPTION"))
            LTXTFailureAction.Text = FnAsgnCaptn(xmlDoc, "FailureAction", "FailureAction", objTdll.FNReadResource(strMPgId & "_FailureAction", strlang, "CAPTION"))
            LTTNChkOrder.Text = FnAsgnCaptn(xmlDoc, "CheckOrder", "ChkOrder", objTdll.FNReadResource(strMPgId & "_ChkOrder", strlang, "CAPTION"))
            LCBOOperation.Text = FnAsgnCaptn(xmlDoc, "Operation", "Operation", objTdll.FNReadResource(strMPgId & "_Operation", strlang, "CAPTION"))

        Catch
            Throw
        End Try
    End Sub

#End Region


End Class
End Namespace
