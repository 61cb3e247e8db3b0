Option Strict Off
Option Explicit On

Imports WELNONOFRW.FRW
Imports System.Xml
Imports VB = Microsoft.VisualBasic

Namespace WELNONO
Partial Public Class UL_FRWBusnsRuleLink_View
    Inherits System.Web.UI.Page


#Region "Process the action of Common Toolbar variables Such as Cancel/Clear/Edit /Add"
    ''' <summary>
    ''' Cancel resets the page in one fixed order. It blanks the parent-form fields (main pages
    ''' only), the audit labels and their dataset columns, the child-menu panel, the clear flags,
    ''' the saved parent toolbar action, the caller task group and the stored task name. Then it
    ''' empties the controls, the dataset and the key controls, and finally calls FnShowNonKeyFlds
    ''' with False, True.
    ''' </summary>
    Private Sub ProcCancelAction()
        Try

            'To Clear the Parent form's control value(s)in Child page
            If IsChildPage = False Then
                FnClearParentFrmCtls()
                FnClearParentFrmKeyCtls()
            End If
            'To Clear the Fields that are audited
            sbRecStatus.InnerText = ""
            ' The labels and the dataset columns below are cleared separately, so clearing only
            ' one would leave the screen and the dataset out of step.
            sbRecModifiedStatus.InnerText = ""
            sbModifiedBy.InnerText = ""
            sbModifiedDate.InnerText = ""


            'To Clear entry in Dataset(dsindv) of Audited Fields

            FnChangeColValues("evRecStatus", "", False)
            FnChangeColValues("evRecModifiedStatus", "", False)
            FnChangeColValues("evModifiedBy", "", False)
            FnChangeColValues("evModifiedDate", "", False)

            'Hide the Data Table in the Page
            Xml2.Visible = False

            ' Setting both flags to True makes the next ProcClearAction empty both key and non-key
            ' controls.
            ViewState("ClrKeyFlds") = True
            ViewState("ClrNonKeyFlds") = True
            ViewState("FocusToCtrl") = Nothing

            'Clear the Session variables that save the Parent Screens Details
            Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN") = Nothing

            'Clear the ViewState entry that stores the Caller TaskGroup
            ViewState("OMTaskGroup") = Nothing
            'Clear the Previous Task Name Which is stored in the Dataset
            FnChangeColValues("evTaskName", "", False)

            'Clear all the form Controls
            FnClearCtls()
            'Clear the Dataset
            FnClearDataset()
            'Clear the Key Controls
            FnClearKeyCtls()
            ' This runs last, after the controls and the dataset have been emptied.
            FnShowNonKeyFlds(False, True)
        Catch
            ' Each Catch in this class only rethrows, so any exception from a helper reaches the
            ' caller unchanged.
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Clear empties only what the ViewState flags allow. Cancel sets both flags True, Edit and the
    ''' view open set both False, and Add sets key False and non-key True. The dataset is cleared in
    ''' every case. For example, after Add, Clear empties only the non-key controls and focuses the
    ''' first control.
    ''' </summary>
    Private Sub ProcClearAction()
        Try
            ' ViewState returns Object, so with Option Strict Off this comparison is late-bound. A
            ' missing entry (Nothing) is not equal to True, so nothing is cleared until an action
            ' procedure has set the flag.
            If ViewState("ClrKeyFlds") = True Then
                FnClearKeyCtls()
                If Not IsChildPage Then
                    FnClearParentFrmKeyCtls()
                End If
                ' Focus is moved only if no "focus" startup script is registered yet, for example
                ' by SetFocus, so an earlier focus request is not overridden.
                If Not IsStartupScriptRegistered("focus") Then
                    FnFocusToFirstKCtl()
                End If

            End If
            If ViewState("ClrNonKeyFlds") = True Then

                FnClearCtls()
                If Not IsChildPage Then
                    FnClearParentFrmCtls()
                End If
                ' This is the same check as above, so if the key block already registered focus,
                ' the first non-key control does not take it.
                If Not IsStartupScriptRegistered("focus") Then
                    FnFocusToFirstCtl()
                End If

            End If
            ' Unlike the control clearing above, the dataset is cleared unconditionally.
            FnClearDataset()
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Edit continues only when FnRetValues gives "-1"; any other result shows the message page for
    ''' the current tool text. On continue it loads the record, prefixes the toolbar state string,
    ''' turns off both clear flags, and shows and enables the controls.
    ''' </summary>
    Private Sub ProcEditAction()
        Try
            Dim objOutput As Object
            objOutput = FnRetValues()
            ' objOutput is an Object, so this is a late-bound comparison with the string "-1".
            If objOutput <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
            Else
                FnRetriveFromDs()

                ' A modified record adds "D|Y:" after the tool text and '#'. For example, ToolTxt
                ' "E" with an existing value "X" gives "E#D|Y:X"; otherwise it gives "E#X".
                If FnRtnColValue("evRecModifiedStatus") = "Y" Then
                    HdnDynTlBrChange.Value = ToolTxt.Value & "#D|Y:" & HdnDynTlBrChange.Value

                Else
                    HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value

                End If
                ViewState("ClrKeyFlds") = False
                ViewState("ClrNonKeyFlds") = False
                FnShowNonKeyFlds(True, True)
                FnEnableBtnCtls(True)
                ' When HDNDisableAll is "Y", the input and sub controls are disabled again after
                ' the buttons were enabled, so the form is read-only while its buttons stay
                ' usable.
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
    ''' Add follows the same "-1" check as Edit. It clears the controls (and the parent-form
    ''' controls on a main page) before retrieving, skips the modified-status check, and keeps
    ''' ClrNonKeyFlds True so that a later Clear empties the non-key fields but keeps the keys.
    ''' </summary>
    Private Sub ProcAddAction()

        Try
            Dim objOutput As Object
            objOutput = FnRetValues()
            If objOutput <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
            Else
                'To Clear the Parent form's control value(s)in Child page
                If IsChildPage = False Then
                    FnClearParentFrmCtls()
                End If

                ' Clearing comes before FnRetriveFromDs, so whatever the retrieve fills in is
                ' kept.
                FnClearCtls()
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                ViewState("ClrKeyFlds") = False
                ViewState("ClrNonKeyFlds") = True
                FnShowNonKeyFlds(True, True)
                FnEnableBtnCtls(True)
            End If
        Catch
            Throw
        End Try

    End Sub

#End Region


#Region "Process The Open Action of the  Main Page "

    ''' <summary>
    ''' Menu id, screen id, MPS number and access right are taken from positions 1 to 4 of
    ''' HdnPageQryStrVal. On the "-1" result the entry and dataset fields are stored and the page
    ''' redirects with them in the query string, with CHILD=YES added for child pages. DoLdCMenu
    ''' records "Y" for the redirect path and "N" when the message page is shown.
    ''' </summary>
    Private Sub ProcMainPgOpenAction()
        Try
            Dim strMenuId As String
            Dim strScrId As String
            Dim strMPSNo As String
            Dim StrAccessRight As String
            Dim objOutput As Object

            strMenuId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            strScrId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            strMPSNo = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            StrAccessRight = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)

            objOutput = FnRetValues()
            If objOutput <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
                ViewState("DoLdCMenu") = "N"
            Else
                AsgnEntColintoStorage()
                AsgnDsfldsintoSession()
                ViewState("DoLdCMenu") = "Y"
                If IsChildPage Then
                    ' Only MPT is URL-encoded; the other values are concatenated as they are.
                    ' Passing False to Redirect lets the request continue instead of aborting the
                    ' thread, so no ThreadAbortException reaches the Catch.
                    Response.Redirect(StrOpenPageName & "?ACR=" & StrAccessRight & "&MID=" & strMenuId & "&SCR=" & strScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPSNo) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                Else
                    Response.Redirect(StrOpenPageName & "?ACR=" & StrAccessRight & "&MID=" & strMenuId & "&SCR=" & strScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPSNo) & "&SCRTYP=" & StrScrType, False)
                End If
            End If


        Catch
            Throw
        End Try
    End Sub
#End Region

#Region "Process The Open Action of the  View Page "
    ''' <summary>
    ''' Opens the view page read-only. It sets the tool text to "V", registers the toolbar script,
    ''' loads the record, turns off both clear flags, disables the input and sub controls while
    ''' enabling the buttons, and focuses txtGetIt. For example, a HdnDynTlBrChange value of "X"
    ''' becomes "V#X".
    ''' </summary>
    Private Sub ProcViewPgOpenAction()
        Try
            ToolTxt.Value = "V"
            FnChangeToPreTBAction()
            FnRetriveFromDs()
            HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
            ViewState("ClrKeyFlds") = False
            ViewState("ClrNonKeyFlds") = False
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

#Region "Fn Change to PreToolBar Action"
    ''' <summary>
    ''' The screen type is taken from ViewState("ScrType") when present; otherwise it is "Y" if
    ''' blnHasChildPage and "N" if not. The value is copied to HdnScrType and passed to objTB.Build
    ''' and objTB.fnChangeTBBtn in a startup script.
    ''' </summary>
    Private Sub FnChangeToPreTBAction()
        Dim StrTmp As String
        Dim StrScrTyp As String

        Try
            ' This late-bound comparison treats an empty string as equal to Nothing, so an empty
            ' stored type also falls back to the child-page test.
            If ViewState("ScrType") <> Nothing Then
                StrScrTyp = ViewState("ScrType")
            Else
                If blnHasChildPage Then
                    StrScrTyp = "Y"
                Else
                    StrScrTyp = "N"
                End If
            End If
            HdnScrType.Value = Trim(StrScrTyp)

            StrTmp = "<SCRIPT language='javascript'>" & _
                               "objTB.Build('" & Trim(StrScrTyp) & "');" & _
                               "objTB.fnChangeTBBtn('" & Trim(StrScrTyp) & "');" & _
                               "</SCRIPT>"
            RegisterStartupScript("ChangeToPreTBAction", StrTmp)
        Catch
            Throw
        End Try
    End Sub
#End Region

#Region "Set Focus Fn "
    ''' <summary>
    ''' The script is registered under the key "focus", which ProcClearAction checks. In the browser
    ''' it focuses the element only when that element is not disabled.
    ''' </summary>
    Private Sub SetFocus(ByVal ctrl As String)
        Dim strFocus As String
        Try
            strFocus = "<SCRIPT language='javascript'>" & _
                        "if (document.getElementById('" & ctrl & "').disabled == false){document.getElementById('" & ctrl & "').focus()};" & _
                        "</SCRIPT>"

            RegisterStartupScript("focus", strFocus)
        Catch
            Throw
        End Try

    End Sub
#End Region

#Region "Procedure  to Call the Open Task Function"
    ''' <summary>
    ''' strTaskGroup is placed verbatim as the script body. IsFromPB chooses between the keys
    ''' "OMTask" and "DefaultOMTask", so one script of each kind can be registered in the same
    ''' response.
    ''' </summary>
    Private Sub ProcRegStartOMTask(ByVal strTaskGroup As String, Optional ByVal IsFromPB As Boolean = False)
        Dim TmpStr As String
        Try
            TmpStr = "<SCRIPT language='javascript'>" & strTaskGroup & "</SCRIPT>"
            If Not IsFromPB Then
                RegisterStartupScript("OMTask", TmpStr)
            Else
                RegisterStartupScript("DefaultOMTask", TmpStr)
            End If

        Catch
            Throw
        End Try

    End Sub

#End Region
    ''' <summary>
    ''' Blanks seven control-setting columns in every TBLOMTASK row but keeps the rows themselves.
    ''' With an empty table the upper bound is -1, so the loop body never runs.
    ''' </summary>
    Private Sub ProcClearOMTaskDS(ByRef dsFlds As DataSet)
        Dim dsTblRow As DataRow
        Dim intcount, i As Integer
        Try
            intcount = dsFlds.Tables("TBLOMTASK").Rows.Count - 1

            For i = 0 To intcount
                dsTblRow = dsFlds.Tables("TBLOMTASK").Rows(i)
                With dsTblRow
                    .Item("CTLID") = ""
                    .Item("ENABLE") = ""
                    .Item("VISIBLE") = ""
                    .Item("READONLY") = ""
                    .Item("ROWHIDE") = ""
                    .Item("CLEARCTL") = ""
                    .Item("FOCUSTOCTRL") = ""
                End With
            Next
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' For each DataView row, the control name is Name with PageName and one more character
    ''' removed, and the first PageCtlCaption of the matching DETAIL/Table node is set to the row's
    ''' Value. For example, PageName "UL1" and Name "UL1_CallerType" give Mid from position 5, which
    ''' is "CallerType". Rows with no matching node are skipped.
    ''' </summary>
    Private Sub ProcAsgnCaptn(ByRef xmlDoc As System.Xml.XmlDocument, ByVal DView As Data.DataView)
        Dim i As Integer
        Dim strCtlName As String
        Dim objNode As XmlNode
        Dim PageName As String
        Dim objNodeCtlCaptn As XmlNodeList

        Try
            PageName = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            For i = 0 To DView.Count - 1
                strCtlName = "DETAIL/Table[PageCtlName='" & Mid(DView(i)("Name"), PageName.Length + 2) & "']/PageCtlName"
                objNode = xmlDoc.SelectSingleNode(strCtlName)
                If Not IsNothing(objNode) Then
                    objNodeCtlCaptn = objNode.ParentNode.SelectNodes("PageCtlCaption")
                    If objNodeCtlCaptn.Count > 0 Then
                        objNodeCtlCaptn.Item(0).InnerText = DView(i)("Value")
                    End If
                End If
            Next
        Catch
            Throw
        End Try

    End Sub

#Region "Procedure to display Child menu items"
    ''' <summary>
    ''' Builds the child-menu XML shown by Xml2. The first table becomes "menus", each later table
    ''' is nested under the one before it, and the numbered table names are turned back into "items"
    ''' in the XML. Xml2 is hidden when the first column is named "Exit" or the second table is
    ''' empty.
    ''' </summary>
    Private Sub ProcChildMenu(ByVal StrToolTxt As String)
        Dim ds As New DataSet
        Dim dsrelation As DataRelation
        Dim tblcount As Integer
        Dim StrScrId As String
        Dim StrXML As String
        Dim xmlDoc As New Xml.XmlDocument()
        Dim dtNow As DateTime
        Dim tsTimeLeave As TimeSpan
        Dim dLoggedTime As DateTime
        Dim t As Integer
        Try
            'Get the Current Screen Id
            If Request.QueryString("MID") <> "" Then
                StrScrId = Request.QueryString("MID")
            Else
                StrScrId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            End If

            dLoggedTime = Now
            dtNow = Now
            tsTimeLeave = dtNow.TimeOfDay
            ' The first argument joins the user id, the screen id from position 2, the date in
            ' Global_asax.DateFormat, two spaces and the time of day.
            ds = ObjOmMgr.FnGetChildMnuDetl(CStr(Session("evUsrId") + FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Format(dLoggedTime.Date(), Global_asax.DateFormat) + "  " + tsTimeLeave.ToString), StrToolTxt, Session("evUsrId"), StrScrId, Session("evJobRole"))
            ds.DataSetName = "menubars"
            If ds.Tables.Count > 0 Then
                ds.Tables(0).TableName = "menus"
                If ds.Tables(0).Columns(0).ColumnName = "Exit" Then
                    Xml2.Visible = False
                    Exit Sub
                End If
            End If
            If ds.Tables.Count > 1 Then
                If ds.Tables(1).Rows.Count = 0 Then
                    Xml2.Visible = False
                    Exit Sub
                End If
                ds.Tables(1).TableName = "items"
                ' Nested relations make GetXml write child rows inside their parent rows. With
                ' three tables, menus links to items1 by column 0 to column 0, and items1 links to
                ' items2 by column 1 to column 0.
                dsrelation = New DataRelation("items", ds.Tables(0).Columns(0), ds.Tables(1).Columns(0), True)
                ds.Relations.Add(dsrelation)
                dsrelation.Nested = True
            End If

            tblcount = ds.Tables.Count - 1            'To find out the total such tables
            For t = 1 To tblcount
                ds.Tables(t).TableName = "items" & t
                If t + 1 <= ds.Tables.Count - 1 Then
                    dsrelation = New DataRelation("items" & t, ds.Tables(t).Columns(1), ds.Tables(t + 1).Columns(0), True)
                    ds.Relations.Add(dsrelation)
                    dsrelation.Nested = True
                End If
            Next
            StrXML = ds.GetXml
            If ds.Tables.Count > 1 Then
                tblcount = ds.Tables.Count - 1 ''To find out the total such tables
                For t = 1 To tblcount
                    ' Removes the number from each table tag so every level is written as items;
                    ' for example, <items2> becomes <items>. The closing '>' in the pattern stops
                    ' "<items1>" from matching "<items10>".
                    StrXML = Replace(StrXML, "<items" & t & ">", "<items>")
                    StrXML = Replace(StrXML, "</items" & t & ">", "</items>")
                Next
            End If
            ' When the dataset has no tables, the visibility of Xml2 is left unchanged.
            If ds.Tables.Count > 0 Then
                xmlDoc.LoadXml(StrXML)
                Xml2.Document = xmlDoc

                Xml2.Visible = True
            End If
        Catch
            Throw
        End Try
    End Sub
#End Region

#Region "Proccess to Open Report Page"

    ''' <summary>
    ''' Opens the report in a window named "OpenReport", so repeated calls reuse that window.
    ''' </summary>
    Private Sub ProcGenerateRpt(ByVal StrReportPath As String)
        Dim tmpStr As String
        Try

            'Double the backslashes for the script string
            StrReportPath = StrReportPath.Replace("\", "\\")
            ' Backslashes are doubled so the path survives the JavaScript string literal; for
            ' example, "\\srv\r.pdf" becomes "\\\\srv\\r.pdf".
            tmpStr = "<script language='javascript'>" & _
                             "window.open('" & StrReportPath & "','OpenReport','width=450,height=400,menubar=yes,resizable=yes,status=no,location=no,titlebar=no,scrollbars=yes,modal=yes')" & _
                             "</script>"
            RegisterStartupScript("OpenReport", tmpStr)
        Catch
            Throw
        End Try


    End Sub
#End Region

    ''' <summary>
    ''' Each label gets its text from FnAsgnCaptn with a default caption read from the resource key
    ''' "&lt;menu id&gt;_&lt;name&gt;" in strlang. For example, menu id "M1" reads "M1_CallerType".
    ''' The page caption passes "BusinessRules" and "PGCaption", while the other labels pass the
    ''' same name twice.
    ''' </summary>
    Private Sub ProcAsgnValToCaptn(ByRef xmlDoc As System.Xml.XmlDocument)
        Dim strMenuId As String
        Try
            strMenuId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            LTXTPGCaption.Text = FnAsgnCaptn(xmlDoc, "BusinessRules", "PGCaption", objTdll.FNReadResource(strMenuId & "_" & "PGCaption", strlang, "CAPTION"))

            LCBOCallerType.Text = FnAsgnCaptn(xmlDoc, "CallerType", "CallerType", objTdll.FNReadResource(strMenuId & "_" & "CallerType", strlang, "CAPTION"))

            LTXTCallerTypeId.Text = FnAsgnCaptn(xmlDoc, "CallerTypeId", "CallerTypeId", objTdll.FNReadResource(strMenuId & "_" & "CallerTypeId", strlang, "CAPTION"))

            LTXTBruleId.Text = FnAsgnCaptn(xmlDoc, "BruleId", "BruleId", objTdll.FNReadResource(strMenuId & "_" & "BruleId", strlang, "CAPTION"))

            LTXTSuccessAction.Text = FnAsgnCaptn(xmlDoc, "SuccessAction", "SuccessAction", objTdll.FNReadResource(strMenuId & "_" & "SuccessAction", strlang, "CAPTION"))

            LTXTFailureAction.Text = FnAsgnCaptn(xmlDoc, "FailureAction", "FailureAction", objTdll.FNReadResource(strMenuId & "_" & "FailureAction", strlang, "CAPTION"))

            LTXTChkOrder.Text = FnAsgnCaptn(xmlDoc, "ChkOrder", "ChkOrder", objTdll.FNReadResource(strMenuId & "_" & "ChkOrder", strlang, "CAPTION"))

            LTXTOperation.Text = FnAsgnCaptn(xmlDoc, "Operation", "Operation", objTdll.FNReadResource(strMenuId & "_" & "Operation", strlang, "CAPTION"))

        Catch
            Throw
        End Try
    End Sub

End Class
End Namespace
