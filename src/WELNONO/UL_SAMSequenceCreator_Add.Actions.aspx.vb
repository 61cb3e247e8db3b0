' Handles the toolbar actions of a sequence-creator page (cancel, clear, add, edit, view, open
' main page) and builds the client scripts, menu XML and captions those actions rely on. The
' handlers coordinate through the ViewState flags ClrKeyFlds and ClrNonKeyFlds: cancel, add, edit
' and view set them, and ProcClearAction later reads them to decide which fields to wipe.
' Client-side behaviour is emitted as startup scripts registered under fixed keys, so the first
' script registered under a key in a request is the one that runs. Captions come from an XML
' document and resource lookups keyed by the first part of HdnPageQryStrVal.
Imports System.Web.UI
Imports WELNONOFRW.FRW.TTDeveloper
Imports OM_SysAdmin

Namespace WELNONO
Partial Public Class UL_SAMSequenceCreator_Add
    Inherits System.Web.UI.Page

#Region "Page Level Routines"

    ''' <summary>
    ''' Resets the page to an empty state; when the page is not a child page, the parent frame's
    ''' fields are cleared first.
    ''' </summary>
    Private Sub ProcCancelAction()
        Try
            If Not IsChildPage Then
                FnClearParentFrmCtls()
                FnClearParentFrmKeyCtls()
            End If
            ' Blanks the status labels and their matching column values so no record status from
            ' the previous record remains.
            sbRecStatus.InnerText = ""
            sbRecModifiedStatus.InnerText = ""
            sbModifiedBy.InnerText = ""
            sbModifiedDate.InnerText = ""
            FnChangeColValues("evRecStatus", "", False)
            FnChangeColValues("evRecModifiedStatus", "", False)
            FnChangeColValues("evModifiedBy", "", False)
            FnChangeColValues("evModifiedDate", "", False)
            ' Hides the child menu and sets both clear flags, so a later clear wipes key and
            ' non-key fields alike.
            Xml2.Visible = False
            ViewState("ClrKeyFlds") = True
            ViewState("ClrNonKeyFlds") = True
            ViewState("FocusToCtrl") = Nothing
            ' Drops the session entry whose key is the page name (second part of HdnPageQryStrVal)
            ' followed by PrntTlBarAXN.
            Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN") = Nothing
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

    ''' <summary>
    ''' Clears only the field groups whose ViewState flag is True, then always clears the dataset.
    ''' </summary>
    Private Sub ProcClearAction()
        Try
            'Clear the page
            'Clear all the page controls and reset the databinding
            If ViewState("ClrKeyFlds") = True Then
                'Here Clear Key fields
                FnClearKeyCtls()
                If IsChildPage = False Then
                    FnClearParentFrmKeyCtls()
                End If
                ' Sets focus only if no "focus" script is registered yet, so focus chosen earlier
                ' in the request, for example by SetFocus, is kept.
                If IsStartupScriptRegistered("focus") = False Then
                    FnFocusToFirstKCtl()
                End If
            End If
            If ViewState("ClrNonKeyFlds") = True Then
                'Here non key fields
                FnClearCtls()
                If IsChildPage = False Then
                    FnClearParentFrmCtls()
                End If
                If IsStartupScriptRegistered("focus") = False Then
                    FnFocusToFirstCtl()
                End If
            End If
            FnClearDataset()
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Loads the current record for editing; any status other than "-1" from FnRetValues shows a
    ''' message and stops before anything changes.
    ''' </summary>
    Private Sub ProcEditAction()
        Try
            ' Edit Button Click
            ' At entry : Either Selection page or from same detail page
            ' If it is from same detail page then set the clear status of the fields
            ' based on the status  send back from the manager object.

            Dim intRtnStatus As Object
            intRtnStatus = FnRetValues()
            If intRtnStatus <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            End If
            FnRetriveFromDs()

            ' The toolbar state string is prefixed with the tool action and "#", plus "D|Y:" when
            ' the record is marked modified, so for action E and a prior value X it becomes
            ' "E#D|Y:X". Each call prepends to the earlier value.
            If FnRtnColValue("evRecModifiedStatus") = "Y" Then
                HdnDynTlBrChange.Value = ToolTxt.Value & "#D|Y:" & HdnDynTlBrChange.Value
            Else
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
            End If
            ' Both flags are False so a later clear keeps the loaded record on screen.
            ViewState("ClrKeyFlds") = False
            ViewState("ClrNonKeyFlds") = False
            FnShowNonKeyFlds(True, True)

            FnEnableBtnCtls(True)
            ' When HDNDisableAll is "Y", fields and sub-controls are disabled while buttons stay
            ' enabled.
            If HDNDisableAll.Value = "Y" Then
                FnEnableCtls(False)
                FnEnableSubCtls(False)
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Prepares a new record: non-key fields are cleared before the dataset values are loaded, so
    ''' only values from the dataset remain.
    ''' </summary>
    Private Sub ProcAddAction()
        Try
            ' Add Button Click
            ' At entry : Clicking at toolbar
            Dim intRtnStatus As Object
            intRtnStatus = FnRetValues()
            If intRtnStatus <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            End If
            If Not IsChildPage Then FnClearParentFrmCtls()
            FnClearCtls()
            FnRetriveFromDs()
            HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
            ' Key fields are kept and non-key fields marked for clearing, so a later clear wipes
            ' only the entered details.
            ViewState("ClrKeyFlds") = False
            ViewState("ClrNonKeyFlds") = True
            FnShowNonKeyFlds(True, True)
            FnEnableBtnCtls(True)
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Stores the current entity and dataset fields, then redirects to StrOpenPageName, passing
    ''' parts 1 to 4 of HdnPageQryStrVal as MID, SCR, MPT and ACR.
    ''' </summary>
    Private Sub ProcMainPgOpenAction()
        Try
            Dim strPgName, strModuleId, strMainPgName, strACRM As String
            Dim intRtnStatus As Object

            strModuleId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            strPgName = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            strMainPgName = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            strACRM = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
            intRtnStatus = FnRetValues()
            ' DoLdCMenu records whether the redirect went ahead: "N" on a failed status, "Y"
            ' otherwise.
            If intRtnStatus <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                ViewState("DoLdCMenu") = "N"
                Exit Sub
            End If
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()
            ViewState("DoLdCMenu") = "Y"
            If IsChildPage Then
                ' The False argument lets the rest of the request run instead of ending the
                ' response at once; child pages add CHILD=YES, and only the main page title is
                ' URL-encoded.
                Response.Redirect(StrOpenPageName & "?ACR=" & strACRM & "&MID=" & strModuleId & "&SCR=" & strPgName & _
                                  "&MPT=" & System.Web.HttpUtility.UrlEncode(strMainPgName) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
            Else
                Response.Redirect(StrOpenPageName & "?ACR=" & strACRM & "&MID=" & strModuleId & "&SCR=" & strPgName & _
                                  "&MPT=" & System.Web.HttpUtility.UrlEncode(strMainPgName) & "&SCRTYP=" & StrScrType, False)
            End If

        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Shows the record read-only: the action is forced to "V", the toolbar is rebuilt, values are
    ''' loaded and every field and sub-control is disabled while buttons stay usable.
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
            ' Registered under the "focus" key, so a later ProcClearAction in the same request
            ' will not move focus again.
            SetFocus("txtGetIt")
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Picks the screen type in order: ViewState ScrType if set, else "Y" when the page has a child
    ''' page, else "N".
    ''' </summary>
    Private Sub FnChangeToPreTBAction()
        Try
            Dim strToolAction As String
            Dim StrScrtyp As String
            If ViewState("ScrType") <> Nothing Then  'For Maint Form ViewState is checked instead of Session
                StrScrtyp = ViewState("ScrType")
            ElseIf blnHasChildPage = True Then
                StrScrtyp = "Y"
            Else
                StrScrtyp = "N"
            End If
            HdnScrType.Value = Trim(StrScrtyp)
            ' The same value is kept in HdnScrType and passed to the client toolbar's Build and
            ' fnChangeTBBtn calls.
            strToolAction = "<SCRIPT language='javascript'>objTB.Build('" & Trim(StrScrtyp) & _
                            "');objTB.fnChangeTBBtn('" & Trim(StrScrtyp) & "');</SCRIPT>"
            RegisterStartupScript("ChangeToPreTBAction", strToolAction)
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' The emitted script focuses the element only if it is not disabled, so a disabled field such
    ''' as one in view mode is left alone.
    ''' </summary>
    Private Sub SetFocus(ByVal ctrl As String)
        Try
            Dim strStartupscript As String
            strStartupscript = "<SCRIPT language='javascript'>if (document.getElementById('" & ctrl & "').disabled == false)" &
                        "{document.getElementById('" & ctrl & "').focus()};" &
                        "</SCRIPT>"
            RegisterStartupScript("focus", strStartupscript)
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Wraps the given script text in a script tag; separate keys let the normal and the default
    ''' task scripts both be registered in one request.
    ''' </summary>
    Private Sub ProcRegStartOMTask(ByVal strTaskGroup As String, Optional ByVal IsFromPB As Boolean = False)
        Try
            'Register the startup script with declared variables
            Dim strScript As String
            strScript = "<SCRIPT language='javascript'>" & strTaskGroup & "</SCRIPT>"
            If IsFromPB = False Then
                RegisterStartupScript("OMTask", strScript)
            Else
                RegisterStartupScript("DefaultOMTask", strScript)
            End If

        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Blanks the seven control-setting columns in each TBLOMTASK row while keeping the rows
    ''' themselves; the existing comment gives the reason.
    ''' </summary>
    Private Sub ProcClearOMTaskDS(ByRef dsFlds As DataSet)
        Try
            'This method set the null (empty string) values to a dataset rows under
            'OMTaskGroup; It sets the existing values of OMtask dataset to Empty string
            'Setting these values to null will reset the contents of OMTaskGroup variable
            'and again page will register the OMTask start up script.

            Dim intRowCtr As Integer
            For intRowCtr = 0 To dsFlds.Tables("TBLOMTASK").Rows.Count - 1
                With dsFlds.Tables("TBLOMTASK").Rows(intRowCtr)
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
    ''' For each DataView row, the control name is taken from Name after the module id and one
    ''' separator character and used to find the matching DETAIL/Table node, whose first
    ''' PageCtlCaption gets the row's Value.
    ''' </summary>
    Private Sub ProcAsgnCaptn(ByRef xmlDoc As Xml.XmlDocument, ByVal DView As DataView)
        Try
            Dim arrValueNode As Xml.XmlNodeList
            Dim NCount, ctr As Integer
            Dim xPath, StrPge As String
            Dim ActCtlNode As Xml.XmlNode
            StrPge = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            NCount = DView.Count - 1
            For ctr = 0 To NCount
                ' Mid is 1-based, so starting at Length + 2 skips Length + 1 characters: with
                ' module "AB" and Name "AB_Prefix" it yields "Prefix".
                xPath = "DETAIL/Table[PageCtlName='" & Mid(DView(ctr).Item("Name"), StrPge.Length + 2) & "']/PageCtlName"
                ActCtlNode = xmlDoc.SelectSingleNode(xPath)
                If Not IsNothing(ActCtlNode) Then
                    arrValueNode = ActCtlNode.ParentNode.SelectNodes("PageCtlCaption")
                    ' Rows with no matching node or no caption element are skipped without error.
                    If arrValueNode.Count > 0 Then
                        arrValueNode.Item(0).InnerText = DView(ctr).Item("Value")
                    End If
                End If
            Next
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Builds the child menu XML from the dataset returned for this user, tool action, module and
    ''' job role, and shows it in Xml2.
    ''' </summary>
    Private Sub ProcChildMenu(ByVal StrToolTxt As String)
        Try
            Dim dsChild As New DataSet
            Dim RDN As DataRelation
            Dim Nct, Ctr As Integer
            Dim StrPgName, strXmlData As String
            Dim DomChildxml As New Xml.XmlDocument
            'To load menu tool bar
            If Not Request.QueryString("MID") = "" Then
                StrPgName = Request.QueryString("MID")
            Else
                StrPgName = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            End If
            ' The first argument joins the user id, page name, formatted date, two spaces and the
            ' time of day.
            dsChild = ObjOmMgr.FnGetChildMnuDetl(Session("evUsrId") + FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Format(Now.Date, Global_asax.DateFormat) + _
                        "  " + Now.TimeOfDay.ToString, StrToolTxt, Session("evUsrId"), StrPgName, Session("evJobRole"))
            dsChild.DataSetName = "menubars"
            If dsChild.Tables.Count > 0 Then
                dsChild.Tables(0).TableName = "menus"
                ' A first column named "Exit" means no menu, so Xml2 is hidden.
                If dsChild.Tables(0).Columns(0).ColumnName = "Exit" Then
                    Xml2.Visible = False
                    Exit Sub
                End If
            End If
            ' An empty second table also hides the menu; otherwise the second table is nested
            ' under the first by matching their first columns.
            If dsChild.Tables.Count > 1 Then
                If dsChild.Tables(1).Rows.Count = 0 Then
                    Xml2.Visible = False
                    Exit Sub
                Else
                    dsChild.Tables(1).TableName = "items"
                    RDN = New DataRelation("items", dsChild.Tables(0).Columns(0), dsChild.Tables(1).Columns(0), True)
                    dsChild.Relations.Add(RDN)
                    RDN.Nested = True
                End If
            End If
            Nct = dsChild.Tables.Count - 1
            ' Each table from the second onward is renamed itemsN and nested in the previous one,
            ' linking column 1 of the parent to column 0 of the child. With three tables: menus,
            ' then items1, then items2.
            For Ctr = 1 To Nct
                dsChild.Tables(Ctr).TableName = "items" & Ctr
                If Ctr + 1 <= dsChild.Tables.Count - 1 Then
                    RDN = New DataRelation("items" & Ctr, dsChild.Tables(Ctr).Columns(1), dsChild.Tables(Ctr + 1).Columns(0), True)
                    dsChild.Relations.Add(RDN)
                    RDN.Nested = True
                End If
            Next
            strXmlData = dsChild.GetXml()
            ' Nested tables must have distinct names in the DataSet, so the names are made
            ' distinct first and the XML tags are renamed afterwards, giving menus/items/items at
            ' every level.
            If dsChild.Tables.Count > 1 Then
                Nct = dsChild.Tables.Count - 1
                For Ctr = 1 To Nct
                    strXmlData = Replace(strXmlData, "<items" & Ctr & ">", "<items>")
                    strXmlData = Replace(strXmlData, "</items" & Ctr & ">", "</items>")
                Next
            End If
            ' With no tables, Xml2 keeps its earlier document and visibility.
            If dsChild.Tables.Count > 0 Then
                DomChildxml.LoadXml(strXmlData)
                Xml2.Document = DomChildxml
                Xml2.Visible = True
            End If
        Catch
            Throw
        End Try
    End Sub

    Private Sub ProcGenerateRpt(ByVal StrReportPath As String)
        Try
            'open report print screen for selecting reports
            StrReportPath = StrReportPath.Replace("\", "\\")
            Dim strStartup As String
            strStartup = "<script language='javascript'>window.open('" & StrReportPath & "','OpenReport','width=450,height=400,menubar=yes,resizable=yes,status=no," & _
                      "location=no,titlebar=no,scrollbars=yes,modal=yes')</script>"
            RegisterStartupScript("OpenReport", strStartup)
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Sets each label's text from FnAsgnCaptn, giving it the XML document, two control names and a
    ''' resource caption keyed by module id plus "_" and the field name.
    ''' </summary>
    Private Sub ProcAsgnValToCaptn(ByRef xmlDoc As Xml.XmlDocument)
        'Assign caption values to the labels
        Try
            Dim strMenu As String
            strMenu = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            LTXTPGCaption.Text = FnAsgnCaptn(xmlDoc, "SequenceCreator", "PGCaption", objTdll.FNReadResource(strMenu + "_PGCaption", strlang, "CAPTION"))
            LTXTPresentYear.Text = FnAsgnCaptn(xmlDoc, "PresentYear", "PresentYear", objTdll.FNReadResource(strMenu + "_PresentYear", strlang, "CAPTION"))
            LTXTPresentMonth.Text = FnAsgnCaptn(xmlDoc, "PresentMonth", "PresentMonth", objTdll.FNReadResource(strMenu + "_PresentMonth", strlang, "CAPTION"))
            LTTNFormatDigit.Text = FnAsgnCaptn(xmlDoc, "FormatDigit", "FormatDigit", objTdll.FNReadResource(strMenu + "_FormatDigit", strlang, "CAPTION"))
            LTXTPrefix.Text = FnAsgnCaptn(xmlDoc, "Prefix", "Prefix", objTdll.FNReadResource(strMenu + "_Prefix", strlang, "CAPTION"))
            LTXTSufix.Text = FnAsgnCaptn(xmlDoc, "Sufix", "Sufix", objTdll.FNReadResource(strMenu + "_Sufix", strlang, "CAPTION"))
            LTXTLocation.Text = FnAsgnCaptn(xmlDoc, "Location", "Location", objTdll.FNReadResource(strMenu + "_Location", strlang, "CAPTION"))
            LTTNIncBy.Text = FnAsgnCaptn(xmlDoc, "IncBy", "IncBy", objTdll.FNReadResource(strMenu + "_IncBy", strlang, "CAPTION"))
            LTTNMaximum.Text = FnAsgnCaptn(xmlDoc, "Maximum", "Maximum", objTdll.FNReadResource(strMenu + "_Maximum", strlang, "CAPTION"))
            LTXTPurpose.Text = FnAsgnCaptn(xmlDoc, "Purpose", "Purpose", objTdll.FNReadResource(strMenu + "_Purpose", strlang, "CAPTION"))
            ' The two names passed differ here: InitialValue for the first and InitialVal for the
            ' second and the resource key.
            LTTNInitialVal.Text = FnAsgnCaptn(xmlDoc, "InitialValue", "InitialVal", objTdll.FNReadResource(strMenu + "_InitialVal", strlang, "CAPTION"))
            LTTNCurrentVal.Text = FnAsgnCaptn(xmlDoc, "CurrentVal", "CurrentVal", objTdll.FNReadResource(strMenu + "_CurrentVal", strlang, "CAPTION"))
            LTXTGN_SubRules.Text = FnAsgnCaptn(xmlDoc, "SubRules", "SubRules", objTdll.FNReadResource(strMenu + "_SubRules", strlang, "CAPTION"))
        Catch
            Throw
        End Try
    End Sub

#End Region

End Class
End Namespace
