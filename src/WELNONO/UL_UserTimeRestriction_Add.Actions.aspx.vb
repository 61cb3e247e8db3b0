' Handles the toolbar actions of a page that adds or edits a user's weekday start and end times
' and holiday access: cancel, clear, edit, add, and opening the main or view page. The action
' processors reset or fill the controls through shared helpers and record in ViewState
' ("ClrKeyFlds", "ClrNonKeyFlds") which field groups the next clear should wipe. ProcClearAction
' therefore depends on the flags left by the last cancel, edit, add or view. Edit, add and
' main-page open go ahead only when FnRetValues yields "-1", and otherwise show a message page
' built from the trimmed ToolTxt value. Client-side work such as rebuilding the toolbar, moving
' focus, running task scripts and opening reports is queued as keyed startup scripts.
Imports System.Web
Imports System.Data.SqlClient
Imports System.Xml
Imports System.Web.UI.WebControls


Imports System.IO



Imports TTDataAccess.DBAccess
Imports TTDataAccess.SqlDBparameter
Imports DAL_SysAdmin
Imports OM_SysAdmin

Imports System.Data.SqlTypes

Namespace WELNONO
Partial Public Class UL_UserTimeRestriction_Add
    Inherits System.Web.UI.Page


#Region "Methods & Functions"

#Region "Action Processor Methods"

    ''' <summary>
    ''' Returns the page to its empty state: clears the status bar and its hidden column copies, the
    ''' controls and the dataset, and sets both clear flags to True so a later clear wipes key and
    ''' non-key fields.
    ''' </summary>
    Private Sub ProcCancelAction()
        Try

            ' Parent form controls are touched only when this page is not running as a child page.
            If (IsChildPage = False) Then
                Call FnClearParentFrmCtls()
                Call FnClearParentFrmKeyCtls()
            End If

            sbRecStatus.InnerText = ""
            sbRecModifiedStatus.InnerText = ""
            sbModifiedBy.InnerText = ""
            sbModifiedDate.InnerText = ""

            Call FnChangeColValues("evRecStatus", "", False)
            Call FnChangeColValues("evRecModifiedStatus", "", False)
            Call FnChangeColValues("evModifiedBy", "", False)
            Call FnChangeColValues("evModifiedDate", "", False)

            Xml2.Visible = False

            ViewState("ClrKeyFlds") = True
            ViewState("ClrNonKeyFlds") = True
            ViewState("FocusToCtrl") = Nothing
            ' The session key is the second value from HdnPageQryStrVal followed by
            ' "PrntTlBarAXN", so only this screen's stored toolbar action is dropped.
            Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN") = Nothing

            ' The task group falls back to the default. If a default exists, its script is
            ' registered under the "DefaultOMTask" key because IsFromPB is True.
            ViewState("OMTaskGroup") = ViewState("DefaultOMTask")
            If ViewState("OMTaskGroup") <> Nothing Then
                Call ProcRegStartOMTask(ViewState("OMTaskGroup"), True)
            End If
            Call FnChangeColValues("evTaskName", "", False)

            Call FnClearCtls()
            Call FnClearDataset()
            Call FnClearKeyCtls()
            Call FnShowNonKeyFlds(False, True)

        Catch
            Throw
        End Try
    End Sub


    ''' <summary>
    ''' Clears only the groups whose flags are True. After edit or view neither group is cleared,
    ''' and after add only the non-key fields are cleared, so the key stays in place.
    ''' </summary>
    Private Sub ProcClearAction()
        Try

            If ViewState("ClrKeyFlds") = True Then
                Call FnClearKeyCtls()

                If IsChildPage = False Then
                    Call FnClearParentFrmKeyCtls()
                End If

                ' Focus is set only if no script is registered under "focus" yet. When both groups
                ' are cleared, the non-key focus call below runs only if this key-field call
                ' registered nothing.
                If IsStartupScriptRegistered("focus") = False Then
                    Call FnFocusToFirstKCtl()
                End If
            End If

            If ViewState("ClrNonKeyFlds") = True Then
                Call FnClearCtls()

                If IsChildPage = False Then
                    Call FnClearParentFrmCtls()
                End If

                If IsStartupScriptRegistered("focus") = False Then
                    Call FnFocusToFirstCtl()
                End If
            End If

            ' The dataset is emptied whatever the flags say.
            Call FnClearDataset()

        Catch
            Throw
        End Try
    End Sub


    ''' <summary>
    ''' Loads the record for editing and prefixes HdnDynTlBrChange with the toolbar value. For
    ''' example, ToolTxt "T" and an old value "P" give "T#D|Y:P" when evRecModifiedStatus is "Y",
    ''' and "T#P" otherwise.
    ''' </summary>
    Private Sub ProcEditAction()
        Try
            Dim RetVal As Object = FnRetValues()

            If RetVal <> "-1" Then
                Call FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                Call FnRetriveFromDs()
                If FnRtnColValue("evRecModifiedStatus") = "Y" Then
                    HdnDynTlBrChange.Value = ToolTxt.Value & "#D|Y:" & HdnDynTlBrChange.Value
                Else
                    HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                End If

                ' Both flags are False, so a later clear leaves the loaded record on screen.
                ViewState("ClrKeyFlds") = False
                ViewState("ClrNonKeyFlds") = False
                Call FnShowNonKeyFlds(True, True)
                Call FnEnableBtnCtls(True)
            End If

        Catch
            Throw
        End Try
    End Sub


    ''' <summary>
    ''' Before loading from the dataset, clears the current non-key controls, and the parent's too
    ''' when this is not a child page. The flags then keep key fields but clear non-key fields on
    ''' the next clear.
    ''' </summary>
    Private Sub ProcAddAction()
        Try

            Dim RetVal As Object = FnRetValues()

            If RetVal <> "-1" Then
                Call FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                If IsChildPage = False Then Call FnClearParentFrmCtls()
                Call FnClearCtls()
                Call FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value

                ViewState("ClrKeyFlds") = False
                ViewState("ClrNonKeyFlds") = True
                Call FnShowNonKeyFlds(True, True)
                Call FnEnableBtnCtls(True)


            End If

        Catch
            Throw
        End Try
    End Sub


    ''' <summary>
    ''' Reads the first four values from HdnPageQryStrVal and redirects to StrOpenPageName with ACR,
    ''' MID, SCR and MPT. Only MPT is URL-encoded, and child pages add CHILD=YES.
    ''' </summary>
    Private Sub ProcMainPgOpenAction()
        Try

            Dim StrMId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            Dim StrScr As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            Dim StrMpt As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            Dim StrACR As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
            Dim RetVal As Object = FnRetValues()

            If RetVal <> "-1" Then
                Call FnShowMsgPage(ToolTxt.Value.Trim, False)
                ' DoLdCMenu records whether the step succeeded: "N" after a failed FnRetValues,
                ' "Y" before the redirect.
                ViewState("DoLdCMenu") = "N"
            Else
                Call AsgnEntColintoStorage()
                Call AsgnDsfldsintoSession()
                ViewState("DoLdCMenu") = "Y"
                If IsChildPage = True Then
                    ' Passing False to Response.Redirect does not end the response at once, so the
                    ' rest of the request still runs.
                    Response.Redirect(StrOpenPageName & "?ACR=" & StrACR & "&MID=" & StrMId & "&SCR=" & StrScr & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrMpt) & "&CHILD=YES", False)
                Else
                    Response.Redirect(StrOpenPageName & "?ACR=" & StrACR & "&MID=" & StrMId & "&SCR=" & StrScr & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrMpt), False)
                End If
            End If

        Catch
            Throw
        End Try
    End Sub


    ''' <summary>
    ''' Forces ToolTxt to "V", rebuilds the toolbar and loads the record read-only. Input and sub
    ''' controls are disabled, buttons stay enabled, and focus goes to txtGetIt.
    ''' </summary>
    Private Sub ProcViewPgOpenAction()
        Try

            ToolTxt.Value = "V"
            Call FnChangeToPreTBAction()
            Call FnRetriveFromDs()
            HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value

            ViewState("ClrKeyFlds") = False
            ViewState("ClrNonKeyFlds") = False
            Call FnShowNonKeyFlds(True, False)

            Call FnEnableCtls(False)
            Call FnEnableSubCtls(False)
            Call FnEnableBtnCtls(True)
            Call SetFocus("txtGetIt")

        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' The screen type comes from ViewState("ScrType") when set. Otherwise it is "Y" if
    ''' blnHasChildPage is True and "N" if not. The trimmed value goes into HdnScrType and into the
    ''' objTB.Build and fnChangeTBBtn calls.
    ''' </summary>
    Private Sub FnChangeToPreTBAction()
        Try

            Dim variable As String
            Dim StrScrtype As String

            If ViewState("ScrType") <> Nothing Then
                StrScrtype = ViewState("ScrType")
            Else
                If blnHasChildPage = True Then
                    StrScrtype = "Y"
                Else
                    StrScrtype = "N"
                End If
            End If

            HdnScrType.Value = Trim(StrScrtype)
            variable = "<SCRIPT language='javascript'>objTB.Build('" & Trim(StrScrtype) &
                        "');objTB.fnChangeTBBtn('" & Trim(StrScrtype) & "');</SCRIPT>"
            RegisterStartupScript("ChangeToPreTBAction", variable)

        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' The script focuses the element only when it is not disabled. It uses the "focus" key, which
    ''' ProcClearAction checks, so calling this first overrides the clear action's default focus.
    ''' </summary>
    Private Sub SetFocus(ByVal ctrl As String)
        Try

            Dim StrFocus As String

            StrFocus = "<SCRIPT language='javascript'>if (document.getElementById('" & ctrl & "').disabled == false){document.getElementById('" & ctrl & "').focus()};</SCRIPT>"
            RegisterStartupScript("focus", StrFocus)

        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' strTaskGroup is inserted as the raw script body. The two keys let a regular task and the
    ''' default task both be registered in one response.
    ''' </summary>
    Private Sub ProcRegStartOMTask(ByVal strTaskGroup As String, Optional ByVal IsFromPB As Boolean = False)
        Try
            Dim strOMScript As String
            strOMScript = "<SCRIPT language='javascript'>" & strTaskGroup & "</SCRIPT>"
            If IsFromPB = False Then
                RegisterStartupScript("OMTask", strOMScript)
            Else
                RegisterStartupScript("DefaultOMTask", strOMScript)
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Blanks seven control-setting columns in every TBLOMTASK row but keeps the rows. The table
    ''' must exist in dsFlds.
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
    ''' For each DataView row, drops the page code and one separator character from Name. For
    ''' example, code "UL01" and Name "UL01_UsrId" start Mid at position 6 and give "UsrId". The
    ''' first PageCtlCaption beside the matching PageCtlName then gets the row's Value, and rows
    ''' with no match are skipped.
    ''' </summary>
    Private Sub ProcAsgnCaptn(ByRef xmlDoc As XmlDocument, ByVal DView As DataView)
        Try
            Dim StrPGCode As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            Dim i As Integer
            Dim nodeList As XmlNodeList
            Dim RoleNode As XmlNode
            Dim exp As String

            For i = 0 To DView.Count - 1
                exp = "DETAIL/Table[PageCtlName='" & Mid(DView(i)("Name"), StrPGCode.Length + 2) & "']/PageCtlName"
                RoleNode = xmlDoc.SelectSingleNode(exp)

                If Not IsNothing(RoleNode) Then
                    nodeList = RoleNode.ParentNode.SelectNodes("PageCtlCaption") 'Part of the caption, provided in the XML file
                    If nodeList.Count > 0 Then
                        nodeList.Item(0).InnerText = (DView(i)("Value"))
                    End If
                End If
            Next

        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Backslashes are doubled so they survive inside the JavaScript string literal. A path
    ''' "C:\r\a.pdf" is written as "C:\\r\\a.pdf", and the browser reads it back with single
    ''' backslashes.
    ''' </summary>
    Private Sub ProcGenerateRpt(ByVal StrReportPath As String)
        Try
            StrReportPath = StrReportPath.Replace("\", "\\")
            Dim strScript As String = "<script language='javascript'>" & _
                                      "window.open('" & StrReportPath & "','OpenReport','width=450,height=400,menubar=yes,resizable=yes,status=no,location=no,titlebar=no,scrollbars=yes,modal=yes')" & _
                                      "</script>"

            RegisterStartupScript("OpenReport", strScript)
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Each of the seventeen labels gets FnAsgnCaptn with an English default, its control key, and
    ''' the resource text found under the page code plus "_" plus that key in the current strlang.
    ''' </summary>
    Private Sub ProcAsgnValToCaptn(ByRef xmlDoc As XmlDocument)
        Try
            Dim StrPGCode As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            LTXTPGCaption.Text = FnAsgnCaptn(xmlDoc, "User Time Restriction", "PGCaption", objTdll.FNReadResource(StrPGCode & "_PGCaption", strlang, "CAPTION"))
            LTXTUsrId.Text = FnAsgnCaptn(xmlDoc, "User ID", "UsrId", objTdll.FNReadResource(StrPGCode & "_UsrId", strlang, "CAPTION"))
            LCHKAllowHolidayAccess.Text = FnAsgnCaptn(xmlDoc, "Allow Holiday Access", "AllowHolidayAccess", objTdll.FNReadResource(StrPGCode & "_AllowHolidayAccess", strlang, "CAPTION"))
            LTIMSundayStartTime.Text = FnAsgnCaptn(xmlDoc, "Sunday Start Time", "SundayStartTime", objTdll.FNReadResource(StrPGCode & "_SundayStartTime", strlang, "CAPTION"))
            LTIMSundayEndTime.Text = FnAsgnCaptn(xmlDoc, "Sunday End Time", "SundayEndTime", objTdll.FNReadResource(StrPGCode & "_SundayEndTime", strlang, "CAPTION"))
            LTIMMondayStartTime.Text = FnAsgnCaptn(xmlDoc, "Monday Start Time", "MondayStartTime", objTdll.FNReadResource(StrPGCode & "_MondayStartTime", strlang, "CAPTION"))
            LTIMMondayEndTime.Text = FnAsgnCaptn(xmlDoc, "Monday End Time", "MondayEndTime", objTdll.FNReadResource(StrPGCode & "_MondayEndTime", strlang, "CAPTION"))
            LTIMTuesdayStartTime.Text = FnAsgnCaptn(xmlDoc, "Tuesday Start Time", "TuesdayStartTime", objTdll.FNReadResource(StrPGCode & "_TuesdayStartTime", strlang, "CAPTION"))
            LTIMTuesdayEndTime.Text = FnAsgnCaptn(xmlDoc, "Tuesday End Time", "TuesdayEndTime", objTdll.FNReadResource(StrPGCode & "_TuesdayEndTime", strlang, "CAPTION"))
            LTIMWednesdayStartTime.Text = FnAsgnCaptn(xmlDoc, "Wednesday Start Time", "WednesdayStartTime", objTdll.FNReadResource(StrPGCode & "_WednesdayStartTime", strlang, "CAPTION"))
            LTIMWednesdayEndTime.Text = FnAsgnCaptn(xmlDoc, "Wednesday End Time", "WednesdayEndTime", objTdll.FNReadResource(StrPGCode & "_WednesdayEndTime", strlang, "CAPTION"))
            LTIMThursdayStartTime.Text = FnAsgnCaptn(xmlDoc, "Thursday Start Time", "ThursdayStartTime", objTdll.FNReadResource(StrPGCode & "_ThursdayStartTime", strlang, "CAPTION"))
            LTIMThursdayEndTime.Text = FnAsgnCaptn(xmlDoc, "Thursday End Time", "ThursdayEndTime", objTdll.FNReadResource(StrPGCode & "_ThursdayEndTime", strlang, "CAPTION"))
            LTIMFridayStartTime.Text = FnAsgnCaptn(xmlDoc, "Friday Start Time", "FridayStartTime", objTdll.FNReadResource(StrPGCode & "_FridayStartTime", strlang, "CAPTION"))
            LTIMFridayEndTime.Text = FnAsgnCaptn(xmlDoc, "Friday End Time", "FridayEndTime", objTdll.FNReadResource(StrPGCode & "_FridayEndTime", strlang, "CAPTION"))
            LTIMSaturdayStartTime.Text = FnAsgnCaptn(xmlDoc, "Saturday Start Time", "SaturdayStartTime", objTdll.FNReadResource(StrPGCode & "_SaturdayStartTime", strlang, "CAPTION"))
            LTIMSaturdayEndTime.Text = FnAsgnCaptn(xmlDoc, "Saturday End Time", "SaturdayEndTime", objTdll.FNReadResource(StrPGCode & "_SaturdayEndTime", strlang, "CAPTION"))
        Catch
            Throw
        End Try
    End Sub

#End Region


#End Region

End Class
End Namespace
