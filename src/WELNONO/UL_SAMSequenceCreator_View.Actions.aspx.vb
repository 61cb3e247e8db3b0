#Region "Namespace"
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Xml
Imports System.Xml.XPath
Imports System.IO
Imports System.Web.UI.Page
Imports System.Data.SqlClient
#End Region
#Region "General Comments"
'Namespaces is a Keyword reserved to specify the namespace used for the Programming Window.
'The Namespaces used will differ from user to user and application to application.
#End Region

Namespace WELNONO
    Partial Public Class UL_SAMSequenceCreator_View
        Inherits System.Web.UI.Page
#Region "Variables"
        'CODER 3: Declare the variables to be used
#End Region
#Region "Web Designer Reserved "
        'Controls defined in the aspx page (Declare ONLY The Main menubar and readonly controls)

#End Region
#Region "Predefined Functions"

#Region "Web Designer Reserved Predefined Functions"
        '        The NEW Subs are defined with the Control and Command which are extracted from the XMLDescription(MetaData XMl file) and generated intelligently
        '        In this Subs the defined function call is done
#Region "Button Action Subs "
        ''' <summary>
        ''' Function ProcCancelAction - to check the processing condition before cancel
        ''' </summary>

        ''' <remarks></remarks>
        Private Sub ProcCancelAction()
            Try
                'Clear All Ctls
                If Not IsChildPage Then
                    FnClearParentFrmCtls()
                    FnClearParentFrmKeyCtls()
                End If
                ' Each status-bar cell is blanked here and in the matching session column just
                ' below. Clearing only one of the two would let the old status return from the
                ' other.
                sbRecStatus.InnerText = ""
                sbRecModifiedStatus.InnerText = ""
                sbModifiedBy.InnerText = ""
                sbModifiedDate.InnerText = ""
                FnChangeColValues("evRecStatus", "", False)
                FnChangeColValues("evRecModifiedStatus", "", False)
                FnChangeColValues("evModifiedBy", "", False)
                FnChangeColValues("evModifiedDate", "", False)
                Xml2.Visible = False
                'reset the variables
                ViewState("ClrKeyFlds") = True
                ViewState("ClrNonKeyFlds") = True
                ViewState("FocusToCtrl") = Nothing
                ' The session key is prefixed with the screen value (position 2 of
                ' HdnPageQryStrVal), so each screen clears only its own stored parent toolbar
                ' action.
                Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN") = Nothing
                ViewState("OMTaskGroup") = Nothing
                FnChangeColValues("evTaskName", "", False)
                'Clear All Ctls and Dataset
                FnClearCtls()
                FnClearDataset()
                'Show Only Key Fields
                FnClearKeyCtls()
                ' FnClearKeyCtls runs first, then the non-key fields are hidden, so the page goes
                ' back to showing only empty key fields.
                FnShowNonKeyFlds(False, True)
            Catch
                ' A bare Throw rethrows the original exception with its stack trace intact. None
                ' of the methods in this class handle errors; they all pass them to the caller.
                Throw
            End Try
        End Sub
        ''' <summary>
        ''' ProcClearAction - Clears the Controls according to the variable set in ProcBackToPrePostAction 
        ''' </summary>

        ''' <remarks></remarks>
        Private Sub ProcClearAction()
            Try
                'Clear All Key Controls & Dataset
                If (ViewState("ClrKeyFlds") = True) Then
                    FnClearKeyCtls()
                    If Not IsChildPage Then
                        'Clear ParentForm KeyFlds
                        FnClearParentFrmKeyCtls()
                    End If
                    'Then Focusto the First Key Fields
                    If Not IsStartupScriptRegistered("focus") Then
                        FnFocusToFirstKCtl()
                    End If
                End If
                'Clear All NonKey Controls & Dataset
                If (ViewState("ClrNonKeyFlds") = True) Then
                    FnClearCtls()
                    If Not IsChildPage Then
                        'Clear ParentForm Fields
                        FnClearParentFrmCtls()
                    End If
                    'Focus on the First NonKey Field
                    If Not IsStartupScriptRegistered("focus") Then
                        FnFocusToFirstCtl()
                    End If
                End If
                ' The dataset is cleared on every call, whatever the two flags say.
                FnClearDataset()
            Catch
                Throw
            End Try
        End Sub
        ''' <summary>
        ''' ProcEditAction - Extracting the value from the Output XML of DESc
        '''          Setting DimensionXML in ViewState - ViewState(VIEWSTATExMl)
        '''          Bind the Dynamic Control
        '''          Bind the Condtn Fields
        '''          Bind the Sub Xml (Dynamic Controls)
        ''' </summary>

        ''' <remarks></remarks>
        Private Sub ProcEditAction()
            Dim objRetVal As Object
            Try
                'Returns the values from the Session Variables 
                'to be defined in the DBCalls
                objRetVal = FnRetValues()
                ' Only "-1" counts as success. Any other return value shows the text in ToolTxt
                ' and stops before any data is bound.
                If objRetVal <> "-1" Then
                    'Could not Insert/Update Sucessfully ,So Showing Error/Warning Message
                    FnShowMsgPage(ToolTxt.Value.Trim, False) 'false makes the page stay on the same page and show the message 'true' changes the page to error page & displays the message
                    'Exit Script
                    Exit Sub
                End If
                'Bind Dataset(DS) if SP Retrives something
                FnRetriveFromDs()
                'By default the record status is last record,but when we do the edit action we are moving to the record modified zone
                'so we change that column value
                If FnRtnColValue("evRecModifiedStatus") = "Y" Then
                    ' The action code goes in front of the "#" and the existing value follows it.
                    ' For example, with ToolTxt "E" and an old value "X", a modified record gives
                    ' "E#D|Y:X" and an unmodified one gives "E#X".
                    HdnDynTlBrChange.Value = ToolTxt.Value & "#D|Y:" & HdnDynTlBrChange.Value
                Else
                    HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                End If

                'ModeAction(Edit/Cancel) KeyFields Can't be Cleared 
                ViewState("ClrKeyFlds") = False
                'ModeAction(Edit/Cancel) NonKeyFields Can't be Cleared 
                ViewState("ClrNonKeyFlds") = False
                'Show All Flds
                FnShowNonKeyFlds(True, True)
                'Enable the Ctls
                FnEnableBtnCtls(True)
                'Check if HdnDisableAll field is Y,if true then disable all Ctls
                If HDNDisableAll.Value = "Y" Then
                    'Disable All 
                    FnEnableCtls(False)
                    ' Disable Toolbar 
                    FnEnableSubCtls(False)
                End If
            Catch
                Throw
            End Try
        End Sub
        ''' <summary>
        ''' ProcAddAction - Executes on Add Function
        ''' </summary>

        ''' <remarks></remarks>
        Private Sub ProcAddAction()
            Dim objRetVal As Object
            Try
                'Returns the values from the Session Variables 
                objRetVal = FnRetValues()
                If objRetVal <> "-1" Then
                    'Could not Insert/Update Sucessfully ,So Showing Error/Warning Message
                    FnShowMsgPage(ToolTxt.Value.Trim, False) 'false makes the page stay on the same page and show the message 'true' changes the page to error page & displays the message
                    'Exit Script
                    Exit Sub
                End If

                'Reset the controls
                If Not IsChildPage Then
                    FnClearParentFrmCtls()
                End If
                FnClearCtls()
                'Bind Dataset(DS) if SP Retrives something
                FnRetriveFromDs()
                'Appends TBAction and RecStatus (Always)
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                'KeyFields Can't be cleared after ADD
                ViewState("ClrKeyFlds") = False
                'NonKeyFields Can be cleared after ADD
                ViewState("ClrNonKeyFlds") = True
                'Show Flds
                FnShowNonKeyFlds(True, True)
                'Enable the Ctls
                FnEnableBtnCtls(True)
            Catch
                Throw
            End Try
        End Sub
        ''' <summary>
        ''' ProcMainPgOpenAction - Executes on Page Open
        ''' </summary>

        ''' <remarks></remarks>
        Private Sub ProcMainPgOpenAction()
            Try
                Dim StrMnuId As String
                Dim strScr As String
                Dim StrMpt As String
                Dim StrAcr As String
                Dim objRetVal As Object

                'Assign Values from HdnPageQryStrVal.Value
                StrMnuId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
                strScr = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
                StrMpt = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
                StrAcr = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)

                'Returns the values from the Session Variables 
                objRetVal = FnRetValues()
                If objRetVal <> "-1" Then
                    'Could not Insert/Update Sucessfully ,So Showing Error/Warning Message
                    FnShowMsgPage(ToolTxt.Value.Trim, False) 'false makes the page stay on the same page and show the message 'true' changes the page to error page & displays the message
                    'Stop further processing
                    ViewState("DoLdCMenu") = "N"
                    Exit Sub
                End If

                AsgnEntColintoStorage()
                AsgnDsfldsintoSession()

                ViewState("DoLdCMenu") = "Y"
                'Redirects to the same page as (Case Search is same as View)
                If IsChildPage Then
                    ' The child variant differs only in the trailing CHILD=YES. Passing False to
                    ' Redirect does not end the response, so the rest of the page lifecycle still
                    ' runs after this line.
                    Response.Redirect(StrOpenPageName & "?ACR=" & StrAcr & "&MID=" & StrMnuId & "&SCR=" & strScr & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrMpt) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                Else
                    Response.Redirect(StrOpenPageName & "?ACR=" & StrAcr & "&MID=" & StrMnuId & "&SCR=" & strScr & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrMpt) & "&SCRTYP=" & StrScrType, False)
                End If

            Catch
                Throw
            End Try
        End Sub
        ''' <summary>
        ''' ProcViewPgOpenAction : Executes on View Clik
        ''' </summary>

        ''' <remarks></remarks>
        Private Sub ProcViewPgOpenAction()
            Try
                'Set ScrAct to Prev
                'Used By Dynamic Tlbr to say from which Af the Tlbr is getting Invoked
                ToolTxt.Value = "V"
                FnChangeToPreTBAction()
                'Bind Dataset(DS) if SP Retrives something
                FnRetriveFromDs()
                'TBAction and RecStatus Update reqd seperately here.as it is not mapped to field in DESC output xml
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                'ModeAction(Edit/Cancel) KeyFields Can't be Cleared 
                ViewState("ClrKeyFlds") = False
                'ModeAction(Edit/Cancel) NonKeyFields Can't be Cleared 
                ViewState("ClrNonKeyFlds") = False
                'Show All Flds
                FnShowNonKeyFlds(True, False)
                'Disable the Ctls
                FnEnableCtls(False)
                'Disable Toolbar 
                FnEnableSubCtls(False)
                'Show the enabled btns in the tlbr as disabled
                FnEnableBtnCtls(True)
                'SetFocus to Txtget it
                SetFocus("txtGetIt")
            Catch
                Throw
            End Try
        End Sub
        ''' <summary>
        ''' FnChangeToPreTBAction - Change to PrevTBAction on View/Child Click.
        ''' This is reqd as on View Click the next button status will be enabled
        ''' </summary>

        ''' <remarks></remarks>
        Private Sub FnChangeToPreTBAction()
            Try
                Dim strTbAction As String
                Dim strTbSucess As String
                'When a user clicks on View in the Main Page-->the page comes in popup-->but the dynamic toolbar builds the 
                'default toolbar of the main page.A js function which is called from a div with a img added====>that calls
                'button ctrl of dynamic tlbr looses its context

                'Reading button status from ViewState(ScrType)--> as during view/child page scrtype is not freezed
                If ViewState("ScrType") <> Nothing Then
                    strTbSucess = ViewState("ScrType")
                Else
                    'Y for child page --used for based on Ultra Scripts
                    'N for Main page
                    If blnHasChildPage Then
                        strTbSucess = "Y"
                    Else
                        strTbSucess = "N"
                    End If
                End If
                ' The same trimmed flag goes into the hidden field and into both toolbar calls in
                ' the script, so server and client see one value.
                HdnScrType.Value = Trim(strTbSucess)
                strTbAction = "<SCRIPT language='javascript'>objTB.Build('" & Trim(strTbSucess) & "');objTB.fnChangeTBBtn('" & Trim(strTbSucess) & "');</SCRIPT>"
                RegisterStartupScript("ChangeToPreTBAction", strTbAction)
            Catch
                Throw
            End Try
        End Sub
        ''' <summary>
        ''' SetFocus - Changes the Focus to the ctrl specified
        ''' </summary>
        ''' <param name="ctrl">
        ''' <para>Required. String . ctrl to be focused </para>
        ''' </param>
        ''' <remarks></remarks>
        Private Sub SetFocus(ByVal ctrl As String)
            Try
                Dim strScriptName As String
                ' Focus is given only when the element is not disabled. View mode disables
                ' controls before calling this.
                strScriptName = "<SCRIPT language='javascript'>if (document.getElementById('" & ctrl & "').disabled == false){document.getElementById('" & ctrl & "').focus()};</SCRIPT>"
                RegisterStartupScript("focus", strScriptName)
            Catch
                Throw
            End Try
        End Sub
#End Region

        ''' <summary>
        ''' ProcRegStartOMTask - Register Start Task Script
        ''' </summary>
        ''' <param name="strTaskGroup">
        ''' <para>Required. String . Name of the Task Group</para>
        ''' </param>
        ''' <remarks></remarks>
        Private Sub ProcRegStartOMTask(ByVal strTaskGroup As String, Optional ByVal IsFromPB As Boolean = False)
            Try
                Dim strScriptName As String
                strScriptName = "<SCRIPT language='javascript'>" & strTaskGroup & "</SCRIPT>"
                ' Two separate keys let both a toolbar task script and a default task script run
                ' in the same request. A second script of the same kind in one request is ignored
                ' because its key is already registered.
                If Not IsFromPB Then
                    RegisterStartupScript("OMTask", strScriptName)
                Else
                    RegisterStartupScript("DefaultOMTask", strScriptName)
                End If
            Catch
                Throw
            End Try
        End Sub
        ''' <summary>
        ''' ProcClearOMTaskDS - Clears the OMTask DS
        ''' </summary>
        ''' <param name="dsFlds">
        ''' <para>Required. DataSet . Dataset containing the XML Data</para>
        ''' </param>
        ''' <remarks></remarks>
        Private Sub ProcClearOMTaskDS(ByRef dsFlds As DataSet)
            Dim iCnt As Integer
            Dim myrow As DataRow
            Try
                ' This expects a table named TBLOMTASK. Rows are kept and only these seven
                ' settings are blanked, so the row count and all other columns stay as they were.
                For iCnt = 0 To dsFlds.Tables("TBLOMTASK").Rows.Count - 1
                    myrow = dsFlds.Tables("TBLOMTASK").Rows(iCnt)
                    myrow("CTLID") = ""
                    myrow("ENABLE") = ""
                    myrow("VISIBLE") = ""
                    myrow("READONLY") = ""
                    myrow("ROWHIDE") = ""
                    myrow("CLEARCTL") = ""
                    myrow("FOCUSTOCTRL") = ""
                    myrow = Nothing
                Next
            Catch
                Throw
            End Try
        End Sub
#End Region
#End Region

#Region "User Pre Defined Functions"
        ''' <summary>
        ''' ProcAsgnCaptn - Assign Captions to the Label Controls of the XML file
        ''' </summary>
        ''' <param name="xmlDoc">XmlDocument containing the XML data read from the XML file </param>
        ''' <param name="DView">DataView holding the names and values of the captions</param>
        ''' <remarks></remarks>
        Private Sub ProcAsgnCaptn(ByRef xmlDoc As XmlDocument, ByVal DView As DataView)
            Dim IntLblPrxLen As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            Try
                Dim StrCtlName As String
                Dim xmlNdlst As XmlNodeList
                Dim xmlNde As System.Xml.XmlNode
                Dim Cnt As Integer
                For Cnt = 0 To DView.Count - 1
                    StrCtlName = "DETAIL/Table[PageCtlName='" & Mid(DView(Cnt).Item("Name"), IntLblPrxLen.Length + 2) & "']/PageCtlName"
                    xmlNde = xmlDoc.SelectSingleNode(StrCtlName)
                    ' Names that have no matching PageCtlName node are skipped. Only the first
                    ' PageCtlCaption under a match is overwritten.
                    If Not IsNothing(xmlNde) Then
                        xmlNdlst = xmlNde.ParentNode.SelectNodes("PageCtlCaption")
                        If xmlNdlst.Count > 0 Then
                            xmlNdlst.Item(0).InnerText = DView(Cnt).Item("Value")
                        End If
                    End If
                Next
            Catch
                Throw
            End Try
        End Sub
        ''' <summary>
        ''' Assign the menu in the Additional Pg in Xml Format
        ''' </summary>
        ''' <param name="StrToolTxt">Current Tlbr Action (A/E/F/N/D/P/V)</param>
        ''' <remarks></remarks>
        Private Sub ProcChildMenu(ByVal StrToolTxt As String)
            Try
                Dim StrMnuId As String
                Dim i As Integer
                Dim DsMenu As New DataSet
                Dim kk As Integer
                Dim StrDelist As String
                Dim MyDataRelation As Data.DataRelation
                Dim xmlDoc As New XmlDocument

                ' A non-empty MID in the query string marks a child page. A missing or empty MID
                ' falls back to position 1 of the hidden field.
                If Request.QueryString("MID") <> "" Then
                    'Page opened as Child Page
                    StrMnuId = Request.QueryString("MID")
                Else
                    'Page opened as Main
                    StrMnuId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
                End If

                'Gets the Child Menu List(Dataset) from ObjOmMgr
                'In Function Fn Get ChildMnuDetl:=================
                'The handling whether to proceed with child pages is done
                'in the ParentforCustom.aspx.vb file in user defined area.The 'FnCheckProcede() function can be used to do this validation.
                DsMenu = ObjOmMgr.FnGetChildMnuDetl(Session("evUsrId") + FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Format(Now.Date, Global_asax.DateFormat) + "  " + Now.TimeOfDay.ToString, StrToolTxt, Session("evUsrId"), StrMnuId, Session("evJobRole"))
                DsMenu.DataSetName = "menubars"
                'Data Table Name will be menus
                If DsMenu.Tables.Count > 0 Then
                    DsMenu.Tables(0).TableName = "menus"
                    ' A first column named "Exit" means the user may not use this page. The
                    ' toolbar is hidden and nothing more is built.
                    If DsMenu.Tables(0).Columns(0).ColumnName = "Exit" Then
                        'User is not authorised for this Page,Page got closed
                        Xml2.Visible = False
                        Exit Sub
                    End If
                End If

                'Data Table Name will be items  
                If DsMenu.Tables.Count > 1 Then
                    'Number of menu items for this menu are = 0 then don't set any menu for additonal page ,Don't show the toolbar itself
                    If DsMenu.Tables(1).Rows.Count = 0 Then
                        Xml2.Visible = False
                        Exit Sub
                    End If
                    DsMenu.Tables(1).TableName = "items"
                    ' Creating constraints means the parent column must hold unique values and
                    ' every child value must exist in the parent. Otherwise Relations.Add throws.
                    MyDataRelation = New Data.DataRelation("items", DsMenu.Tables(0).Columns(0), DsMenu.Tables(1).Columns(0), True)
                    DsMenu.Relations.Add(MyDataRelation)
                    MyDataRelation.Nested = True

                End If
                ' Table 1 is renamed again here to "items1". The relation added above still points
                ' at the same table, because it holds the table's columns rather than its name.
                For i = 1 To DsMenu.Tables.Count - 1
                    DsMenu.Tables(i).TableName = "items" & i
                    If i + 1 <= DsMenu.Tables.Count - 1 Then
                        ' Each level links its second column to the first column of the next
                        ' level. Nested relations make GetXml write the child rows inside their
                        ' parent rows.
                        MyDataRelation = New Data.DataRelation("items" & i, DsMenu.Tables(i).Columns(1), DsMenu.Tables(i + 1).Columns(0), True)
                        DsMenu.Relations.Add(MyDataRelation)
                        MyDataRelation.Nested = True
                    End If
                Next

                'For setting the level for the data in the XML Spy file
                StrDelist = DsMenu.GetXml()
                If DsMenu.Tables.Count > 1 Then
                    For kk = 1 To DsMenu.Tables.Count - 1
                        ' Every level is renamed back to a plain "items" element. For example,
                        ' with three tables the output goes from menus/items1/items2 to
                        ' menus/items/items. The closing ">" in the search text keeps "<items1>"
                        ' from matching "<items10>".
                        StrDelist = Replace(StrDelist, "<items" & kk & ">", "<items>")
                        StrDelist = Replace(StrDelist, "</items" & kk & ">", "</items>")
                    Next
                End If
                ' With no tables at all, no document is loaded and Xml2 keeps its current
                ' visibility.
                If DsMenu.Tables.Count > 0 Then
                    xmlDoc.LoadXml(StrDelist)
                    Xml2.Document = xmlDoc
                    Xml2.Visible = True
                End If
            Catch
                Throw
            End Try
        End Sub
        ''' <summary>
        ''' ProcGenerateRpt - Code to establish the link to the Report Viewer Page
        ''' </summary>
        ''' <param name="StrReportPath">Report path.Required Report Viewer file (aspx) along with the Query string that need to be displayed</param>
        ''' <remarks></remarks>
        Private Sub ProcGenerateRpt(ByVal StrReportPath As String)
            Try
                'Assign Path
                StrReportPath = StrReportPath.Replace("\", "\\")

                Dim StrScriptName As String
                StrScriptName = "<script language='javascript'>window.open('" & StrReportPath & "','OpenReport','width=450,height=400,menubar=yes,resizable=yes,status=no,location=no,titlebar=no,scrollbars=yes,modal=yes')</script>"
                ' Only one report window script is registered per request, because a second
                ' registration under "OpenReport" is ignored.
                RegisterStartupScript("OpenReport", StrScriptName)
            Catch
                Throw
            End Try
        End Sub
        ''' <summary>
        ''' ProcAsgnValToCaptn
        ''' </summary>
        ''' <param name="xmlDoc"></param>
        ''' <remarks></remarks>
        Private Sub ProcAsgnValToCaptn(ByRef xmlDoc As XmlDocument)
            Try
                Dim StrMnuId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
                'CODER 12 : Captions of the Screen and Labels are read from Database-Resource File and assigned here.
                'Returns the Value from the Dataset (First Param-> XML Doc; Second Param-> TagName Inside the Caption Tag That needs to be Changed; 
                'Third Param-> Name which identifies the Caption ;; Fourth Param -> Caption in the Selected Language) 
                LTXTPGCaption.Text = FnAsgnCaptn(xmlDoc, "SequenceCreator", "PGCaption", objTdll.FNReadResource(StrMnuId & "_PGCaption", strlang, "CAPTION"))
                'End of the Screen Captions
                'CODER 13 : The Labels Captions should be written by combining the PageNo(i.e. First Part of the MetaDescription) and the Field Name(i.e. The Real Field Name)
                'If both these are not written then we will not identify whether the Label should point to which page no and which field caption
                'assign caption for all the Lbl controls here
                LTXTPresentYear.Text = FnAsgnCaptn(xmlDoc, "PresentYear", "PresentYear", objTdll.FNReadResource(StrMnuId & "_PresentYear", strlang, "CAPTION"))
                LTXTPresentMonth.Text = FnAsgnCaptn(xmlDoc, "PresentMonth", "PresentMonth", objTdll.FNReadResource(StrMnuId & "_PresentMonth", strlang, "CAPTION"))
                LTXTFormatDigit.Text = FnAsgnCaptn(xmlDoc, "FormatDigit", "FormatDigit", objTdll.FNReadResource(StrMnuId & "_FormatDigit", strlang, "CAPTION"))
                LTXTSufix.Text = FnAsgnCaptn(xmlDoc, "Sufix", "Sufix", objTdll.FNReadResource(StrMnuId & "_Sufix", strlang, "CAPTION"))
                LTXTIncBy.Text = FnAsgnCaptn(xmlDoc, "IncBy", "IncBy", objTdll.FNReadResource(StrMnuId & "_IncBy", strlang, "CAPTION"))
                LTXTMaximum.Text = FnAsgnCaptn(xmlDoc, "Maximum", "Maximum", objTdll.FNReadResource(StrMnuId & "_Maximum", strlang, "CAPTION"))
                ' Here the tag name "InitialValue" differs from the caption name and resource key
                ' "InitialVal". All of these strings, spellings included, are looked up exactly as
                ' written.
                LTXTInitialVal.Text = FnAsgnCaptn(xmlDoc, "InitialValue", "InitialVal", objTdll.FNReadResource(StrMnuId & "_InitialVal", strlang, "CAPTION"))
                LTXTCurrentVal.Text = FnAsgnCaptn(xmlDoc, "CurrentVal", "CurrentVal", objTdll.FNReadResource(StrMnuId & "_CurrentVal", strlang, "CAPTION"))
                LTXTPrefix.Text = FnAsgnCaptn(xmlDoc, "Prefix", "Prefix", objTdll.FNReadResource(StrMnuId & "_Prefix", strlang, "CAPTION"))
                LTXTPurpose.Text = FnAsgnCaptn(xmlDoc, "Purpose", "Purpose", objTdll.FNReadResource(StrMnuId & "_Purpose", strlang, "CAPTION"))
                LTXTLocation.Text = FnAsgnCaptn(xmlDoc, "Location", "Location", objTdll.FNReadResource(StrMnuId & "_Location", strlang, "CAPTION"))

                LTXTGN_SubRules.Text = FnAsgnCaptn(xmlDoc, "SubRules", "SubRules", objTdll.FNReadResource(StrMnuId & "_SubRules", strlang, "CAPTION"))
            Catch
                Throw
            End Try
        End Sub

#End Region

    End Class
End Namespace
