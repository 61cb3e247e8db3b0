' Handles the toolbar actions of a page that edits a screen's start and end times for each
' weekday: cancel, clear, edit, add, opening the main page and viewing a record. Add, edit and
' main-page open first call FnRetValues and go on only when it returns "-1"; any other result
' shows a message page built from ToolTxt. Each action records in ViewState whether key and
' non-key fields should be cleared, and ProcClearAction reads those flags later. Client-side
' effects are sent as startup scripts under fixed keys, and ASP.NET emits only the first script
' registered under a key in a request.
Imports System.Data
Imports System.Web
Imports System.Xml
Imports WELNONOFRW.FRW.TTSharedDB
Imports WELNONOFRW.FRW.TTDataTypes
Imports WELNONOFRW.FRW.TTCallProc
Imports WELNONOFRW.FRW.TTDataManagement
Imports WELNONOFRW.FRW.TTDataSetFunctions
Imports WELNONOFRW.FRW.TTCallXMLData
Imports TTSelector.Selector
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports TTDateWeb.DateWeb

Namespace WELNONO
Partial Public Class UL_SAM_sScreenTimeRstrct_Add
    Inherits System.Web.UI.Page

    Protected WithEvents Xml2 As Global.System.Web.UI.WebControls.Xml
    ''' <summary>
    ''' Its value is split by FnRetPageHdnVal into numbered parts: part 1 is the page id and
    ''' resource prefix, part 2 the screen id, part 3 MPT and part 4 ACR.
    ''' </summary>
    Protected WithEvents HdnPageQryStrVal As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnScrType As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents txtGetIt As Global.System.Web.UI.HtmlControls.HtmlInputText
    ''' <summary>
    ''' Holds the toolbar action code, which the action handlers put in front of HdnDynTlBrChange
    ''' followed by "#".
    ''' </summary>
    Protected WithEvents ToolTxt As Global.System.Web.UI.HtmlControls.HtmlInputHidden

#Region " CUSTOM CODE "

    ''' <summary>
    ''' Language passed to FNReadResource when captions are looked up.
    ''' </summary>
    Dim strlang As String
    Dim dsFlds As DataSet
    ''' <summary>
    ''' When False, parent-frame controls are cleared along with this page's controls; when True,
    ''' the main-page redirect adds CHILD=YES.
    ''' </summary>
    Dim IsChildPage As Boolean

    ''' <summary>
    ''' Returns the page to its starting state: clears the record-status labels and their column
    ''' values, hides Xml2, drops the stored parent toolbar action and restores the default task
    ''' script.
    ''' </summary>
    Private Sub ProcCancelAction()

        Try

            If IsChildPage = False Then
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

            ' Both flags are set to True so the next ProcClearAction resets key and non-key
            ' fields.
            ViewState("ClrKeyFlds") = True
            ViewState("ClrNonKeyFlds") = True
            ViewState("FocusToCtrl") = Nothing

            ' The session key is the screen id followed by "PrntTlBarAXN".
            Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN") = Nothing
            ViewState("OMTaskGroup") = ViewState("DefaultOMTask")

            ' The default task is registered only when one exists, and True sends it under the
            ' "DefaultOMTask" key.
            If ViewState("OMTaskGroup") <> Nothing Then
                ProcRegStartOMTask(ViewState("OMTaskGroup"), True)
            End If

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
    ''' Clears only the groups flagged by the last action. After an edit both flags are False, so
    ''' only the dataset is cleared. After an add only the non-key fields are cleared.
    ''' </summary>
    Private Sub ProcClearAction()

        Try

            If ViewState("ClrKeyFlds") = True Then
                FnClearKeyCtls()
                If IsChildPage = False Then
                    FnClearParentFrmKeyCtls()
                End If
                ' Focus moves to the first key control only when no "focus" script has been
                ' registered in this request, so an earlier SetFocus call takes precedence.
                If IsStartupScriptRegistered("focus") = False Then
                    FnFocusToFirstKCtl()
                End If
            End If

            If ViewState("ClrNonKeyFlds") = True Then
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

    Private Sub ProcEditAction()

        Try

            Dim dTemp
            dTemp = FnRetValues()
            If dTemp <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)

            Else
                FnRetriveFromDs()
                ' A modified record adds a "#D|Y:" marker. For example, a ToolTxt of V and a
                ' previous value of abc give "V#D|Y:abc"; an unmodified record gives "V#abc".
                If FnRtnColValue("evRecModifiedStatus") = "Y" Then
                    HdnDynTlBrChange.Value = ToolTxt.Value + "#D|Y:" + HdnDynTlBrChange.Value
                Else
                    HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                End If

                ' Both flags are False so that a later clear keeps the record just loaded for
                ' editing.
                ViewState("ClrKeyFlds") = False
                ViewState("ClrNonKeyFlds") = False
                FnShowNonKeyFlds(True, True)
                FnEnableBtnCtls(True)
            End If

        Catch
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Keeps the key fields but blanks the non-key controls before loading from the dataset. The
    ''' flags then make the next clear reset only the non-key fields.
    ''' </summary>
    Private Sub ProcAddAction()

        Try

            Dim dTemp
            dTemp = FnRetValues()
            If dTemp <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                If IsChildPage = False Then
                    FnClearParentFrmCtls()
                End If
                FnClearCtls()
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                ViewState("ClrKeyFlds") = False
                ViewState("ClrNonKeyFlds") = True
                FnShowNonKeyFlds(True, True)
                FnEnableBtnCtls(True)
            End If

        Catch
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds the page URL from the four parts of HdnPageQryStrVal. Only MPT is URL-encoded.
    ''' DoLdCMenu is set to "Y" on success and "N" on failure.
    ''' </summary>
    Private Sub ProcMainPgOpenAction()
        Try
            Dim PageId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            Dim ScreenId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            Dim MPT = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            Dim ACR = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
            Dim dTemp

            dTemp = FnRetValues()
            If dTemp <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                ViewState("DoLdCMenu") = "N"
            Else
                AsgnEntColintoStorage()
                AsgnDsfldsintoSession()
                ViewState("DoLdCMenu") = "Y"

                If IsChildPage Then
                    ' Passing False to Redirect does not end the response, so execution continues
                    ' past this call and no ThreadAbortException is raised.
                    Response.Redirect(StrOpenPageName & "?ACR=" & ACR & "&MID=" & PageId & "&SCR=" & ScreenId & "&MPT=" & System.Web.HttpUtility.UrlEncode(MPT) & "&CHILD=YES", False)
                Else
                    Response.Redirect(StrOpenPageName & "?ACR=" & ACR & "&MID=" & PageId & "&SCR=" & ScreenId & "&MPT=" & System.Web.HttpUtility.UrlEncode(MPT), False)
                End If
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Shows the loaded record read-only: controls and sub-controls are disabled, the buttons stay
    ''' enabled and focus goes to txtGetIt.
    ''' </summary>
    Private Sub ProcViewPgOpenAction()
        Try
            ' "V" must be set before the toolbar script and HdnDynTlBrChange are built, so that
            ' the change string starts with "V#".
            ToolTxt.Value = "V"
            FnChangeToPreTBAction()
            FnRetriveFromDs()
            HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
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

    ''' <summary>
    ''' Chooses the screen type and registers a script that rebuilds the client toolbar for it. A
    ''' value stored in ViewState takes priority; otherwise the type is "Y" when blnHasChildPage is
    ''' True and "N" when it is not. An empty stored string compares equal to Nothing here and falls
    ''' through to that check.
    ''' </summary>
    Private Sub FnChangeToPreTBAction()

        Try

            Dim ScrTyp As String
            If ViewState("ScrType") <> Nothing Then
                ScrTyp = ViewState("ScrType")
            ElseIf blnHasChildPage = True Then
                ScrTyp = "Y"
            Else
                ScrTyp = "N"
            End If

            HdnScrType.Value = Trim(ScrTyp)

            Dim strCks As String
            strCks = "<SCRIPT language='javascript'>objTB.Build('" & Trim(ScrTyp) & "');objTB.fnChangeTBBtn('" & Trim(ScrTyp) & "');</SCRIPT>"

            RegisterStartupScript("ChangeToPreTBAction", strCks)

        Catch
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' The script focuses the element only when it is not disabled. Its "focus" key is the one
    ''' ProcClearAction checks before moving focus itself.
    ''' </summary>
    Private Sub SetFocus(ByVal ctrl As String)
        Try
            Dim strScript As String
            strScript = "<SCRIPT language='javascript'>if (document.getElementById('" + ctrl + "').disabled == false){document.getElementById('" + ctrl + "').focus()};</SCRIPT>"
            RegisterStartupScript("focus", strScript)
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' The task group is wrapped as the body of a script tag. IsFromPB selects the registration
    ''' key, so a regular task and a default task can both be emitted in one request.
    ''' </summary>
    Private Sub ProcRegStartOMTask(ByVal strTaskGroup As String, Optional ByVal IsFromPB As Boolean = False)

        Try

            Dim strCks As String
            strCks = "<SCRIPT language='javascript'>" & strTaskGroup & "</SCRIPT>"

            If IsFromPB = False Then
                RegisterStartupScript("OMTask", strCks)
            Else
                RegisterStartupScript("DefaultOMTask", strCks)
            End If

        Catch
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Blanks seven columns in every TBLOMTASK row but keeps the rows. The table must exist in
    ''' dsFlds, or the loop fails.
    ''' </summary>
    Private Sub ProcClearOMTaskDS(ByRef dsFlds As DataSet)

        Try

            Dim i As Integer
            For i = 0 To dsFlds.Tables("TBLOMTASK").Rows.Count - 1
                With dsFlds.Tables("TBLOMTASK").Rows(i)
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
    ''' Copies caption values from DView into matching PageCtlCaption nodes of the XML document.
    ''' Rows with no matching DETAIL/Table node are skipped.
    ''' </summary>
    Private Sub ProcAsgnCaptn(ByRef xmlDoc As XmlDocument, ByVal DView As DataView)

        Dim strPgCtnTblVwNm As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)

        Try

            Dim i As Integer
            For i = 0 To DView.Count - 1
                Dim XmlPageCtlNode As XmlNodeList
                Dim idNode As XmlNode
                Dim cname As String
                ' Mid is 1-based, so starting at length+2 removes the page prefix and one
                ' separator character. With prefix "ABC" and Name "ABC_Menu_Id", the lookup name
                ' is "Menu_Id".
                cname = "DETAIL/Table[PageCtlName='" & Mid(DView(i)("Name"), strPgCtnTblVwNm.Length + 2) & "']/PageCtlName"
                idNode = xmlDoc.SelectSingleNode(cname)
                If Not IsNothing(idNode) Then
                    XmlPageCtlNode = idNode.ParentNode.SelectNodes("PageCtlCaption")
                    If XmlPageCtlNode.Count > 0 Then
                        ' Only the first PageCtlCaption under the matched Table node is
                        ' overwritten.
                        XmlPageCtlNode.Item(0).InnerText = DView(i)("Value")
                    End If
                End If
            Next

        Catch
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Opens the report path in a new browser window through a startup script.
    ''' </summary>
    Private Sub ProcGenerateRpt(ByVal StrReportPath As String)

        Try

            ' Backslashes are doubled so they survive inside the single-quoted JavaScript string.
            ' For example, a\b is written as a\\b, which the browser reads back as a\b.
            StrReportPath = StrReportPath.Replace("\", "\\")
            Dim StrTmp As String
            StrTmp = "<script language='javascript'>window.open('" & StrReportPath & "','OpenReport','width=450,height=400,menubar=yes,resizable=yes,status=no,location=no,titlebar=no,scrollbars=yes,modal=yes')</script>"

            RegisterStartupScript("OpenReport", StrTmp)

        Catch
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Sets the page caption, the screen id label and fourteen weekday start/end labels. Each label
    ''' calls FnAsgnCaptn with the XML document, a default caption, the control name and the
    ''' resource read under the key prefix + "_" + control name in strlang.
    ''' </summary>
    Private Sub ProcAsgnValToCaptn(ByRef xmlDoc As XmlDocument)

        Try
            Dim strAppPath As String
            strAppPath = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)


            LTXTPGCaption.Text = FnAsgnCaptn(xmlDoc, "ScreenTimeRestriction", "PGCaption", objTdll.FNReadResource(strAppPath & "_PGCaption", strlang, "CAPTION"))
            LTXTMenu_Id.Text = FnAsgnCaptn(xmlDoc, "Screen Id", "Menu_Id", objTdll.FNReadResource(strAppPath & "_Menu_Id", strlang, "CAPTION"))
            LTIMSundayStartTime.Text = FnAsgnCaptn(xmlDoc, "Sunday Start Time", "SundayStartTime", objTdll.FNReadResource(strAppPath & "_SundayStartTime", strlang, "CAPTION"))
            LTIMSundayEndTime.Text = FnAsgnCaptn(xmlDoc, "Sunday End Time", "SundayEndTime", objTdll.FNReadResource(strAppPath & "_SundayEndTime", strlang, "CAPTION"))
            LTIMMondayStartTime.Text = FnAsgnCaptn(xmlDoc, "Monday Start Time", "MondayStartTime", objTdll.FNReadResource(strAppPath & "_MondayStartTime", strlang, "CAPTION"))
            LTIMMondayEndTime.Text = FnAsgnCaptn(xmlDoc, "Monday End Time", "MondayEndTime", objTdll.FNReadResource(strAppPath & "_MondayEndTime", strlang, "CAPTION"))
            LTIMTuesdayStartTime.Text = FnAsgnCaptn(xmlDoc, "Tuesday Start Time", "TuesdayStartTime", objTdll.FNReadResource(strAppPath & "_TuesdayStartTime", strlang, "CAPTION"))
            LTIMTuesdayEndTime.Text = FnAsgnCaptn(xmlDoc, "Tuesday End Time", "TuesdayEndTime", objTdll.FNReadResource(strAppPath & "_TuesdayEndTime", strlang, "CAPTION"))
            LTIMWednesdayStartTime.Text = FnAsgnCaptn(xmlDoc, "Wednesday Start Time", "WednesdayStartTime", objTdll.FNReadResource(strAppPath & "_WednesdayStartTime", strlang, "CAPTION"))
            LTIMWednesdayEndTime.Text = FnAsgnCaptn(xmlDoc, "Wednesday End Time", "WednesdayEndTime", objTdll.FNReadResource(strAppPath & "_WednesdayEndTime", strlang, "CAPTION"))
            LTIMThursdayStartTime.Text = FnAsgnCaptn(xmlDoc, "Thursday Start Time", "ThursdayStartTime", objTdll.FNReadResource(strAppPath & "_ThursdayStartTime", strlang, "CAPTION"))
            LTIMThursdayEndTime.Text = FnAsgnCaptn(xmlDoc, "Thursday End Time", "ThursdayEndTime", objTdll.FNReadResource(strAppPath & "_ThursdayEndTime", strlang, "CAPTION"))
            LTIMFridayStartTime.Text = FnAsgnCaptn(xmlDoc, "Friday Start Time", "FridayStartTime", objTdll.FNReadResource(strAppPath & "_FridayStartTime", strlang, "CAPTION"))
            LTIMFridayEndTime.Text = FnAsgnCaptn(xmlDoc, "Friday End Time", "FridayEndTime", objTdll.FNReadResource(strAppPath & "_FridayEndTime", strlang, "CAPTION"))
            LTIMSaturdayStartTime.Text = FnAsgnCaptn(xmlDoc, "Saturday Start Time", "SaturdayStartTime", objTdll.FNReadResource(strAppPath & "_SaturdayStartTime", strlang, "CAPTION"))
            LTIMSaturdayEndTime.Text = FnAsgnCaptn(xmlDoc, "Saturday End Time", "SaturdayEndTime", objTdll.FNReadResource(strAppPath & "_SaturdayEndTime", strlang, "CAPTION"))


        Catch
            Throw
        End Try

    End Sub

#End Region

End Class
End Namespace
