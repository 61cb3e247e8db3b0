Imports System.Xml
Imports System.Data
Imports System.Web.UI

Namespace WELNONO
Partial Public Class UL_ChrgBOLnk_Add
    Inherits System.Web.UI.Page

#Region "Page Controls"
#End Region

#Region "Detault Variable Declaration"

    'declaration of dataset 
    'Declaration of other dlls
    'Declaration of Page variables
    'Object for DAL Dll
    'True if page has child page
    'Opening Page Name
#End Region
#Region "Procedure for kiling Cancel Button Event"
    ''' <summary>
    ''' Runs on the Cancel path of the toolbar and resets the screen to an empty state. Both
    ''' ClrKeyFlds and ClrNonKeyFlds are set to True here, so a later ProcClearAction clears key and
    ''' non-key controls alike.
    ''' </summary>
    Private Sub ProcCancelAction()
        Try
            ' Parent-page controls are cleared only when this page is not a child. A child page
            ' leaves its parent's fields as they are.
            If IsChildPage = False Then
                'Clear the Parent form controls
                Call FnClearParentFrmCtls()
                Call FnClearParentFrmKeyCtls()
            End If
            'Clear the Record Status Fileds,keyctls,Nonkeyctls
            sbRecStatus.InnerText = ""
            sbRecModifiedStatus.InnerText = ""
            sbModifiedBy.InnerText = ""
            sbModifiedDate.InnerText = ""
            ' The False third argument is also used for every other storage column this class
            ' resets. It keeps the stored record status in step with the blanked labels above.
            Call FnChangeColValues("evRecStatus", "", False)
            Call FnChangeColValues("evRecModifiedStatus", "", False)
            Call FnChangeColValues("evModifiedBy", "", False)
            Call FnChangeColValues("evModifiedDate", "", False)
            'hide Child menus
            Xml2.Visible = False
            ' These two flags decide what ProcClearAction clears. Cancel sets both to True, Add
            ' sets only the non-key flag to True, and Edit and view-page open set both to False.
            ViewState("ClrKeyFlds") = True
            ViewState("ClrNonKeyFlds") = True
            ViewState("FocusToCtrl") = Nothing
            'Clear the ParentToolBar Action
            Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN") = Nothing
            'Clear the OM Task group
            ViewState("OMTaskGroup") = Nothing
            Call FnChangeColValues("evTaskName", "", False)
            Call FnClearCtls()
            Call FnClearDataset()
            Call FnClearKeyCtls()
            Call FnShowNonKeyFlds(False, True)
        Catch
            Throw
        End Try

    End Sub

#End Region
#Region "Procedure for Clear Action"
    Private Sub ProcClearAction()
        Try
            ' If the flag was never set, comparing Nothing with True gives False, and only the
            ' dataset is cleared. Example: right after ProcAddAction (key False, non-key True),
            ' only the non-key controls and the dataset are cleared.
            If ViewState("ClrKeyFlds") = True Then
                Call FnClearKeyCtls()
                If IsChildPage = False Then
                    'Clear the Frame Location and Borology Controls in Parent Page
                    Call FnClearParentFrmKeyCtls()
                End If
                ' SetFocus registers its script under the key focus. So when a focus script is
                ' already queued in this request, the first-control focus call is skipped.
                If IsStartupScriptRegistered("focus") = False Then
                    'Focus to First Key Ctl
                    Call FnFocusToFirstKCtl()
                End If
            End If
            If ViewState("ClrNonKeyFlds") = True Then
                Call FnClearCtls()
                If IsChildPage = False Then
                    'Clear the Frame Location and Borology Controls in Parent Page
                    Call FnClearParentFrmCtls()
                End If
                If IsStartupScriptRegistered("focus") = False Then
                    'Focus to First NonKey Ctl
                    Call FnFocusToFirstCtl()
                End If
            End If
            Call FnClearDataset()
        Catch
            Throw
        End Try

    End Sub


#End Region
#Region "Procedure for Edit Button Event"
    Private Sub ProcEditAction()
        Try
            Dim StrReturn
            ' FnRetValues returning "-1" is the only result that lets the edit go ahead. Any other
            ' value shows the message for the current ToolTxt action and stops.
            StrReturn = FnRetValues()
            If StrReturn <> "-1" Then
                Call FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            End If
            Call FnRetriveFromDs()
            ' HdnDynTlBrChange grows at the front on each action. Example: ToolTxt "M", modified
            ' status "Y", and an old value "X" give "M#D|Y:X". Without the Y status the result
            ' would be "M#X".
            If FnRtnColValue("evRecModifiedStatus") = "Y" Then
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & "D|Y:" & HdnDynTlBrChange.Value
            Else
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
            End If
            ViewState("ClrKeyFlds") = False
            ViewState("ClrNonKeyFlds") = False
            Call FnShowNonKeyFlds(True, True)
            Call FnEnableBtnCtls(True)
            ' Both calls after the colon belong to this single-line If, so controls are disabled
            ' only when HDNDisableAll is "Y". The button controls enabled above stay enabled.
            If HDNDisableAll.Value = "Y" Then Call FnEnableCtls(False) : Call FnEnableSubCtls(False)
        Catch
            Throw
        End Try

    End Sub

#End Region
#Region "Procedure for Add Button Event"
    Private Sub ProcAddAction()
        Try
            Dim StrReturn
            StrReturn = FnRetValues()
            If StrReturn <> "-1" Then
                Call FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            End If
            ' The parent's controls are cleared before this page's controls and before the dataset
            ' is read back. The refill from the dataset therefore lands on blank controls.
            If IsChildPage = False Then
                Call FnClearParentFrmCtls()
            End If
            Call FnClearCtls()
            Call FnRetriveFromDs()
            HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
            ViewState("ClrKeyFlds") = False
            ViewState("ClrNonKeyFlds") = True
            Call FnShowNonKeyFlds(True, True)
            Call FnEnableBtnCtls(True)
        Catch
            Throw
        End Try

    End Sub

#End Region
#Region " Procedure for MainPage Open Action"
    Private Sub ProcMainPgOpenAction()
        Try
            Dim StrReturn
            Dim StrMenuId, StrPgTyp, StrScrName, StrAccessRight As String

            ' Positions 1 to 4 of the hidden query-string value supply the MID, SCR, MPT and ACR
            ' parameters of the redirect below.
            StrMenuId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            StrScrName = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            StrPgTyp = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            StrAccessRight = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
            StrReturn = FnRetValues()
            If StrReturn <> "-1" Then
                Call FnShowMsgPage(ToolTxt.Value.Trim, False)
                ' DoLdCMenu records whether this open went ahead: N when FnRetValues rejected it,
                ' Y just before the redirect.
                ViewState("DoLdCMenu") = "N"
                Exit Sub
            End If

            ' Entity columns and dataset fields are saved before redirecting, so the opened page
            ' can read them from storage and session.
            Call AsgnEntColintoStorage()
            Call AsgnDsfldsintoSession()
            ViewState("DoLdCMenu") = "Y"
            If IsChildPage = True Then
                ' Passing False means the request is not ended. Code after the call keeps running,
                ' and the redirect is sent when the page finishes. Only MPT is URL-encoded, and
                ' CHILD=YES is added only for a child page.
                Response.Redirect(StrOpenPageName & "?ACR=" & StrAccessRight & "&MID=" & StrMenuId & "&SCR=" & StrScrName & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrPgTyp) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
            Else
                Response.Redirect(StrOpenPageName & "?ACR=" & StrAccessRight & "&MID=" & StrMenuId & "&SCR=" & StrScrName & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrPgTyp) & "&SCRTYP=" & StrScrType, False)
            End If
        Catch
            Throw
        End Try

    End Sub

#End Region
#Region "Procedure for ViewPage Open Action"
    Private Sub ProcViewPgOpenAction()
        Try
            ' ToolTxt is set to V first, so the HdnDynTlBrChange entry built below starts with V#.
            ToolTxt.Value = "V"
            Call FnChangeToPreTBAction()
            Call FnRetriveFromDs()
            HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
            ViewState("ClrKeyFlds") = False
            ViewState("ClrNonKeyFlds") = False
            ' The non-key fields are shown, but the controls and sub-controls are then disabled,
            ' leaving only the button controls usable.
            Call FnShowNonKeyFlds(True, False)
            Call FnEnableCtls(False)
            Call FnEnableSubCtls(False)
            Call FnEnableBtnCtls(True)
            SetFocus("txtGetIt")
        Catch
            Throw
        End Try

    End Sub

#End Region
#Region "Procedure to change the PageToolBar type during from view Page"
    Private Sub FnChangeToPreTBAction()
        Dim StrScript As String
        ' This local variable hides the class-level StrScrType used in the redirect URLs. Setting
        ' it here changes only the hidden field and the script.
        Dim StrScrType As String
        Try
            'If ScrType Not Assigned in aspx or hidden value not assigned in mainpage open action
            'then get the value of childpage value from ScrType variable 
            If ViewState("ScrType") <> Nothing Then
                StrScrType = ViewState("ScrType")
            Else
                If blnHasChildPage = True Then
                    StrScrType = "Y"
                Else
                    StrScrType = "N"
                End If
            End If
            HdnScrType.Value = Trim(StrScrType)
            ' The same Y or N value is passed to both client-side calls, which first build the
            ' toolbar and then switch its buttons.
            StrScript = "<SCRIPT language='javascript'>objTB.Build('" & Trim(StrScrType) & "');" & _
                "objTB.fnChangeTBBtn('" & Trim(StrScrType) & "');</SCRIPT>"
            RegisterStartupScript("ChangeToPreTBAction", StrScript)
        Catch
            Throw
        End Try
    End Sub
#End Region
#Region "Procedure to Set the Focus"
    Private Sub SetFocus(ByVal ctrl As String)
        Try
            Dim StrScript As String
            ' The generated script focuses the element only when it is not disabled, so focusing a
            ' disabled control does no harm.
            StrScript = "<SCRIPT language='javascript'>if (document.getElementById('" & ctrl & "').disabled == false)" & _
                                        "{document.getElementById('" & ctrl & "').focus()};</SCRIPT>"
            ' A second registration under the same key is ignored by RegisterStartupScript. So the
            ' first focus request in a postback wins, which is why ProcClearAction checks this
            ' key.
            RegisterStartupScript("focus", StrScript)
        Catch
            Throw
        End Try

    End Sub
#End Region
#Region "Procedure to Register Startup Script for OM Task"
    Private Sub ProcRegStartOMTask(ByVal strTaskGroup As String, Optional ByVal IsFromPB As Boolean = False)
        Dim StrScript As String
        Try
            ' strTaskGroup is placed in the script block unchanged, so it must already be valid
            ' JavaScript.
            StrScript = "<SCRIPT language='javascript'>" & strTaskGroup & "</SCRIPT>"
            ' Two separate keys let a task-control script and a page-base script both be
            ' registered in the same request. Without them, one would silently drop the other.
            If IsFromPB = False Then ''from task control
                RegisterStartupScript("OMTask", StrScript)
            Else 'From Page Base
                RegisterStartupScript("DefaultOMTask", StrScript)
            End If
        Catch
            Throw
        End Try
    End Sub

#End Region
#Region "Procedure for Clearing  OM Task Dataset"
    Private Sub ProcClearOMTaskDS(ByRef dsFlds As DataSet)
        Try
            Dim rCount As Int32
            Dim rRow As DataRow
            ' The rows are kept and only their seven settings columns are blanked. The table
            ' TBLOMTASK must be present in dsFlds.
            For rCount = 0 To dsFlds.Tables("TBLOMTASK").Rows.Count - 1
                rRow = dsFlds.Tables("TBLOMTASK").Rows(rCount)
                rRow("CTLID") = ""
                rRow("ENABLE") = ""
                rRow("VISIBLE") = ""
                rRow("READONLY") = ""
                rRow("ROWHIDE") = ""
                rRow("CLEARCTL") = ""
                rRow("FOCUSTOCTRL") = ""
                rRow = Nothing
            Next
        Catch
            Throw
        End Try
    End Sub

#End Region
#Region "Procedure for assign caption to controls"
    Private Sub ProcAsgnCaptn(ByRef xmlDoc As Xml.XmlDocument, ByVal DView As DataView)
        Try
            Dim I As Integer
            Dim StrKeyVal As String
            Dim xNodList As System.Xml.XmlNodeList
            Dim xNod As Xml.XmlNode
            Dim Lang As String = strlang
            For I = 0 To DView.Count - 1
                ' Mid skips the language prefix plus one separator character. Example: strlang
                ' "EN" and Name "EN_PrdID" start at position 4, giving "PrdID". That name is then
                ' matched against PageCtlName in the XPath.
                StrKeyVal = "DETAIL/Table[PageCtlName='" & Mid(DView(I)("Name"), Lang.Length + 2) & "']/PageCtlName"
                xNod = xmlDoc.SelectSingleNode(StrKeyVal)
                If IsNothing(xNod) = False Then
                    xNodList = xNod.ParentNode.SelectNodes("PageCtlCaption")
                    ' Only the first PageCtlCaption under the matched node is overwritten. Names
                    ' with no matching node are skipped.
                    If xNodList.Count > 0 Then xNodList.Item(0).InnerText = DView(I)("Value")
                End If
            Next

        Catch
            Throw
        End Try
    End Sub

#End Region
#Region "Procedure to bind the child menu to xml control"
    Private Sub ProcChildMenu(ByVal StrToolTxt As String)
        Try
            Dim ds As New DataSet
            Dim iChilds, XmlMnModule As Int32
            Dim StrMenuid, StrXml As String
            Dim xmlDoc As New Xml.XmlDocument
            ' A MID in the query string takes precedence over position 1 of the hidden
            ' query-string value.
            If Request.QueryString("MID") <> "" Then
                StrMenuid = Request.QueryString("MID")
            Else
                StrMenuid = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            End If
            ds = ObjOmMgr.FnGetChildMnuDetl(Session("evUsrId") + FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Format(Now.Date, Global_asax.DateFormat) + "  " + Now.TimeOfDay.ToString, StrToolTxt, Session("evUsrId"), StrMenuid, Session("evJobRole"))
            ds.DataSetName = "menubars"
            If ds.Tables.Count > 0 Then
                ds.Tables(0).TableName = "menus"
                ' A first column named Exit hides the child menu and stops before any XML is
                ' built.
                If ds.Tables(0).Columns(0).ColumnName = "Exit" Then Xml2.Visible = False : Exit Sub
            End If
            If ds.Tables.Count > 1 Then
                If ds.Tables(1).Rows.Count = 0 Then Xml2.Visible = False : Exit Sub
                ds.Tables(1).TableName = "items"
                ' With createConstraints True, the parent column values must be unique; otherwise
                ' Relations.Add throws and the exception is rethrown.
                Dim rel As DataRelation = New DataRelation("items", ds.Tables(0).Columns(0), ds.Tables(1).Columns(0), True)
                ds.Relations.Add(rel)
                rel.Nested = True
            End If
            ' The loop renames table 1 from items to items1. Each table i is then nested under the
            ' previous one by joining its column 1 to column 0 of table i+1.
            XmlMnModule = ds.Tables.Count - 1
            For iChilds = 1 To XmlMnModule
                ds.Tables(iChilds).TableName = "items" & iChilds
                If iChilds + 1 <= ds.Tables.Count - 1 Then
                    Dim rel As DataRelation = New DataRelation("items" & iChilds, ds.Tables(iChilds).Columns(1), ds.Tables(iChilds + 1).Columns(0), True)
                    ds.Relations.Add(rel)
                    rel.Nested = True
                End If
            Next
            StrXml = ds.GetXml
            If ds.Tables.Count > 1 Then
                XmlMnModule = ds.Tables.Count - 1
                For iChilds = 1 To XmlMnModule
                    ' GetXml writes nested rows as elements named after their tables. This
                    ' replacement gives every level the same element name. Example: tables menus,
                    ' items1 and items2 give <items> elements at both depths.
                    StrXml = Replace(StrXml, "<items" & iChilds & ">", "<items>")
                    StrXml = Replace(StrXml, "</items" & iChilds & ">", "</items>")
                Next
            End If
            If ds.Tables.Count > 0 Then
                ' Clearing XmlResolver stops LoadXml from fetching any external resources while it
                ' parses.
                xmlDoc.XmlResolver = Nothing
                xmlDoc.LoadXml(StrXml)
                Xml2.Document = xmlDoc
                Xml2.Visible = True
            End If
        Catch
            Throw
        End Try

    End Sub

#End Region
#Region "Procedure to Generate Reports"
    Private Sub ProcGenerateRpt(ByVal StrReportPath As String)
        Try
            Dim StrScript As String
            ' Backslashes are doubled so the path survives inside the JavaScript string literal.
            ' Example: C:\r.pdf becomes C:\\r.pdf.
            StrReportPath = StrReportPath.Replace("\", "\\")
            StrScript = "<script language='javascript'>"
            StrScript = StrScript & "window.open('" & StrReportPath & "','OpenReport','width=450,height=400,menubar=yes,resizable=yes,status=no,location=no,titlebar=no,scrollbars=yes,modal=yes')"
            StrScript = StrScript & "</script>"
            RegisterStartupScript("OpenReport", StrScript)
        Catch
            Throw
        End Try
    End Sub
#End Region
#Region "Procedure to assign Values to caption control"
    Private Sub ProcAsgnValToCaptn(ByRef xmlDoc As Xml.XmlDocument)
        Try
            Dim strMId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            ' Each caption is built from a default text, a control key and the resource named by
            ' the menu ID, an underscore and that key, read for strlang.
            LTXTPGCaption.Text = FnAsgnCaptn(xmlDoc, "Charge BO Link", "PGCaption", objTdll.FNReadResource(strMId & "_PGCaption", strlang, "CAPTION"))
            LTXTPrdChrgID.Text = FnAsgnCaptn(xmlDoc, "Product Charge ID", "PrdChrgID", objTdll.FNReadResource(strMId & "_PrdChrgID", strlang, "CAPTION"))
            LTXTChrgBOID.Text = FnAsgnCaptn(xmlDoc, "Charge BO ID", "ChrgBOID", objTdll.FNReadResource(strMId & "_ChrgBOID", strlang, "CAPTION"))
            LTXTPrdID.Text = FnAsgnCaptn(xmlDoc, "Product ID", "PrdID", objTdll.FNReadResource(strMId & "_PrdID", strlang, "CAPTION"))
            LTXTAcctID.Text = FnAsgnCaptn(xmlDoc, "Account ID", "AcctID", objTdll.FNReadResource(strMId & "_AcctID", strlang, "CAPTION"))
            LCHKAllowSingleTime.Text = FnAsgnCaptn(xmlDoc, "Allow Single Time", "AllowSingleTime", objTdll.FNReadResource(strMId & "_AllowSingleTime", strlang, "CAPTION"))
            LCHKIsAdjChrg.Text = FnAsgnCaptn(xmlDoc, "Is Adjust Charge", "IsAdjChrg", objTdll.FNReadResource(strMId & "_IsAdjChrg", strlang, "CAPTION"))
            LTXTAppAcctSPName.Text = FnAsgnCaptn(xmlDoc, "App Acct SP Name", "AppAcctSPName", objTdll.FNReadResource(strMId & "_AppAcctSPName", strlang, "CAPTION"))
            LTXTYrsCalcSPName.Text = FnAsgnCaptn(xmlDoc, "Yrs Calc SP Name", "YrsCalcSPName", objTdll.FNReadResource(strMId & "_YrsCalcSPName", strlang, "CAPTION"))
            LTXTMnsCalcSPName.Text = FnAsgnCaptn(xmlDoc, "Mns Calc SP Name", "MnsCalcSPName", objTdll.FNReadResource(strMId & "_MnsCalcSPName", strlang, "CAPTION"))
            LTXTDaysCalcSPName.Text = FnAsgnCaptn(xmlDoc, "Days Calc SP Name", "DaysCalcSPName", objTdll.FNReadResource(strMId & "_DaysCalcSPName", strlang, "CAPTION"))
            LTXTAmtCalcSPName.Text = FnAsgnCaptn(xmlDoc, "Amt Calc SP Name", "AmtCalcSPName", objTdll.FNReadResource(strMId & "_AmtCalcSPName", strlang, "CAPTION"))
            LTXTChargeId.Text = FnAsgnCaptn(xmlDoc, "Charge ID", "ChargeId", objTdll.FNReadResource(strMId & "_ChargeId", strlang, "CAPTION"))
            LTXTGN_.Text = FnAsgnCaptn(xmlDoc, "", "", objTdll.FNReadResource(strMId & "_", strlang, "CAPTION"))
        Catch ex As Exception
            ' Throw with no argument rethrows the caught exception unchanged. The variable ex is
            ' not used.
            Throw
        End Try
    End Sub
#End Region
End Class
End Namespace
