' Partial code-behind for the user leave unblock add page: it handles the toolbar actions (cancel,
' clear, edit, add, view and opening the main page), the Get It shortcut, the G/H/U tool codes,
' captions and client startup scripts. Most actions first call FnRetValues and go on only when it
' returns "-1"; otherwise the message page is shown for the current tool code. Actions set the
' ViewState flags ClrKeyFlds and ClrNonKeyFlds, and ProcClearAction later reads them to decide
' which fields to wipe. Shared state lives in ViewState, in Session entries whose keys start with
' a segment of the pipe-separated HdnPageQryStrVal, and in the ColnEntVar collections that
' FnChangeColValues edits. Before any redirect, the entity values and dataset fields are stored so
' the target page can read them.
#Region "Imports Directives"
Imports System.Web
Imports System.Web.UI
Imports System.Xml
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Data.SqlClient
#End Region

Namespace WELNONO
    Partial Public Class UL_UserLeaveUnBlock_Add
        Inherits System.Web.UI.Page

#Region "User Defined Procedures"

#Region "Toolbar Related Procedures"

        ''' <summary>
        ''' Resets the page to an empty state: it blanks the status bar labels and their matching
        ''' entity values, hides Xml2 and clears all controls and the dataset. Both clear flags are
        ''' set to True, so a later ProcClearAction wipes key and non-key fields. The parent frame's
        ''' controls are cleared only when this is not a child page.
        ''' </summary>
        Private Sub ProcCancelAction()
            Try
                If Not IsChildPage Then
                    FnClearParentFrmCtls()
                    FnClearParentFrmKeyCtls()
                End If
                sbRecStatus.InnerText = ""
                sbRecModifiedStatus.InnerText = ""
                sbModifiedBy.InnerText = ""
                sbModifiedDate.InnerText = ""
                FnChangeColValues("evRecStatus", "")
                FnChangeColValues("evRecModifiedStatus", "")
                FnChangeColValues("evModifiedBy", "")
                FnChangeColValues("evModifiedDate", "")
                Xml2.Visible = False
                ViewState("ClrKeyFlds") = True
                ViewState("ClrNonKeyFlds") = True
                ViewState("FocusToCtrl") = Nothing
                ' The key is segment 2 of HdnPageQryStrVal plus "PrntTlBarAXN". This is the slot
                ' FnGetIt fills with the screen id, so clearing it drops the inherited toolbar
                ' mode.
                Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN") = Nothing
                ' The default task script is restored before being registered, so a task group
                ' chosen earlier does not survive the cancel.
                ViewState("OMTaskGroup") = ViewState("DefaultOMTask")
                If ViewState("OMTaskGroup") <> Nothing Then
                    ' Passing True registers the script under "DefaultOMTask" rather than
                    ' "OMTask", so it does not collide with a task script registered in the same
                    ' request.
                    ProcRegStartOMTask(ViewState("OMTaskGroup"), True)
                End If
                FnChangeColValues("evTaskName", "")
                FnClearCtls()
                FnClearDataset()
                FnClearKeyCtls()
                FnShowNonKeyFlds(False)
            Catch
                Throw
            End Try
        End Sub

        ''' <summary>
        ''' Clears only what the last action flagged. After Cancel both groups are cleared; after
        ''' Edit neither is (both False); after Add only non-key fields are. The dataset is cleared
        ''' in every case.
        ''' </summary>
        Private Sub ProcClearAction()
            Try
                If ViewState("ClrKeyFlds") = True Then
                    FnClearKeyCtls()
                    If Not IsChildPage Then
                        FnClearParentFrmKeyCtls()
                    End If
                    ' The focus script is skipped when one is already registered under "focus"
                    ' (for example by SetFocus), so an earlier focus request in this request is
                    ' kept.
                    If Not IsStartupScriptRegistered("focus") Then
                        FnFocusToFirstKCtl()
                    End If
                End If
                If ViewState("ClrNonKeyFlds") = True Then
                    FnClearCtls()
                    If Not IsChildPage Then
                        FnClearParentFrmCtls()
                    End If
                    If Not IsStartupScriptRegistered("focus") Then
                        FnFocusToFirstCtl()
                    End If
                End If
                FnClearDataset()
            Catch
                Throw
            End Try
        End Sub

        ''' <summary>
        ''' Loads the selected record for editing. When validation fails, the message page is shown
        ''' for the trimmed tool code and nothing is loaded.
        ''' </summary>
        Private Sub ProcEditAction()
            Try
                Dim Ret As Object
                Ret = FnRetValues()
                If Ret <> "-1" Then
                    FnShowMsgPage(ToolTxt.Value.Trim)
                    Exit Sub
                End If
                ' For a record whose modified status is "Y", "#D|Y" is appended to the tool code
                ' in the hidden field the client toolbar reads.
                If FnRtnColValue("evRecModifiedStatus") = "Y" Then
                    HdnDynTlBrChange.Value = ToolTxt.Value & "#D|Y"
                End If
                FnRetriveFromDs()
                ' Both flags are False, so a following clear keeps the loaded values.
                ViewState("ClrKeyFlds") = False
                ViewState("ClrNonKeyFlds") = False
                FnShowNonKeyFlds(True, True)
                FnEnableBtnCtls(True)
            Catch
                Throw
            End Try
        End Sub

        ''' <summary>
        ''' Like edit, but the non-key controls (and the parent frame's, on a top-level page) are
        ''' wiped before the dataset values are loaded. The key fields stay, and only non-key fields
        ''' are flagged for later clearing.
        ''' </summary>
        Private Sub ProcAddAction()
            Try
                Dim Ret As Object
                Ret = FnRetValues()
                If Ret <> "-1" Then
                    FnShowMsgPage(ToolTxt.Value.Trim)
                    Exit Sub
                End If
                If Not IsChildPage Then
                    FnClearParentFrmCtls()
                End If
                FnClearCtls()
                FnRetriveFromDs()
                ViewState("ClrKeyFlds") = False
                ViewState("ClrNonKeyFlds") = True
                FnShowNonKeyFlds(True, True)
                FnEnableBtnCtls(True)
            Catch
                Throw
            End Try
        End Sub

        ''' <summary>
        ''' Segments 1 to 4 of HdnPageQryStrVal are menu id, path, tag and access rights, the layout
        ''' FnGetIt writes. DoLdCMenu records whether the main page is about to open ("Y") or
        ''' validation failed ("N").
        ''' </summary>
        Private Sub ProcMainPgOpenAction()
            Try
                Dim StrMenuId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
                Dim StrMnuPath As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
                Dim StrMPTag As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
                Dim StrAcr As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
                Dim Ret As Object
                Ret = FnRetValues()
                If Ret <> "-1" Then
                    FnShowMsgPage(ToolTxt.Value.Trim)
                    ViewState("DoLdCMenu") = "N"
                    Exit Sub
                End If
                ' State is saved before redirecting so the opened page can pick up the current
                ' entity values and dataset fields.
                AsgnEntColintoStorage()
                AsgnDsfldsintoSession()
                ViewState("DoLdCMenu") = "Y"
                If IsChildPage Then
                    ' Only the MPT tag is URL-encoded, and CHILD=YES is added for child pages.
                    ' Passing False does not end the response, so the rest of the page lifecycle
                    ' still runs after this call.
                    Response.Redirect(StrOpenPageName & "?ACR=" & StrAcr & "&MID=" & StrMenuId & "&SCR=" & StrMnuPath & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrMPTag) & "&CHILD=YES", False)
                Else
                    Response.Redirect(StrOpenPageName & "?ACR=" & StrAcr & "&MID=" & StrMenuId & "&SCR=" & StrMnuPath & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrMPTag), False)
                End If
            Catch
                Throw
            End Try
        End Sub

        ''' <summary>
        ''' Switches to view mode: the tool code becomes "V", the toolbar is rebuilt, data is loaded
        ''' and the non-key fields are shown, but editing controls are disabled while buttons stay
        ''' enabled.
        ''' </summary>
        Private Sub ProcViewPgOpenAction()
            Try
                ToolTxt.Value = "V"
                FnChangeToPreTBAction()
                FnRetriveFromDs()
                ViewState("ClrKeyFlds") = False
                ViewState("ClrNonKeyFlds") = False
                FnShowNonKeyFlds(True, False)
                FnEnableCtls(False)
                FnEnableSubCtls(False)
                FnEnableBtnCtls(True)
            Catch
                Throw
            End Try
        End Sub

#End Region

#Region "Misc Procedures"
        ''' <summary>
        ''' Chooses the screen type from ViewState ScrType. Without it, the type is "Y" when the
        ''' page has a child page, else "N". For example, with no ScrType and blnHasChildPage True,
        ''' HdnScrType becomes "Y" and the script runs objTB.Build('Y');objTB.fnChangeTBBtn('Y').
        ''' </summary>
        Private Sub FnChangeToPreTBAction()
            Try
                Dim StrScrType As String
                Dim StrScript As String
                If ViewState("ScrType") <> Nothing Then
                    StrScrType = ViewState("ScrType")
                Else
                    If blnHasChildPage Then
                        StrScrType = "Y"
                    Else
                        StrScrType = "N"
                    End If
                End If
                HdnScrType.Value = Trim(StrScrType)
                StrScript = "<SCRIPT language='javascript'>objTB.Build('" & Trim(StrScrType) & "');objTB.fnChangeTBBtn('" & Trim(StrScrType) & "');</SCRIPT>"
                ' Registered under a fixed key, so only one toolbar rebuild script is emitted per
                ' request.
                RegisterStartupScript("ChangeToPreTBAction", StrScript)
            Catch
                Throw
            End Try
        End Sub

        ''' <summary>
        ''' The control name is inserted as the element id. The key "focus" is the one
        ''' ProcClearAction checks before setting its own focus.
        ''' </summary>
        Private Sub SetFocus(ByVal ctrl As String)
            Try
                Dim strFocusScript As String
                strFocusScript = "<SCRIPT language='javascript'>" & "document.getElementById('" & ctrl & "').focus() " & "</SCRIPT>"
                RegisterStartupScript("focus", strFocusScript)
            Catch
                Throw
            End Try
        End Sub

        ''' <summary>
        ''' strTaskGroup is script text that is wrapped in script tags as is. Using separate keys
        ''' for the two modes lets a default task and a regular task both run in one request.
        ''' </summary>
        Private Sub ProcRegStartOMTask(ByVal strTaskGroup As String, Optional ByVal IsFromPB As Boolean = False)
            Try
                Dim strOMTaskScript As String
                strOMTaskScript = "<SCRIPT language='javascript'>" & strTaskGroup & "</SCRIPT>"
                If IsFromPB = False Then
                    RegisterStartupScript("OMTask", strOMTaskScript)
                Else
                    RegisterStartupScript("DefaultOMTask", strOMTaskScript)
                End If
            Catch
                Throw
            End Try
        End Sub

        ' Purpose : Created to clear the DataSet
        Private Sub ProcClearOMTaskDS(ByRef dsFlds As DataSet)
            ' Blanks the seven control-state columns of every row in TBLOMTASK in place; the row
            ' count does not change. A missing table gives Nothing from the Tables indexer, and
            ' the resulting exception is rethrown.
            Try
                Dim RowNum As Integer
                For RowNum = 0 To dsFlds.Tables("TBLOMTASK").Rows.Count - 1
                    With dsFlds.Tables("TBLOMTASK").Rows(RowNum)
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
        ''' For each view row, the page-code prefix plus one separator character is stripped from
        ''' Name, and the matching XML control's caption is replaced. For example, with prefix
        ''' "UL01" (length 4) and Name "UL01_EmpId", Mid starts at 6 and yields "EmpId", which gives
        ''' the query DETAIL/Table[PageCtlName='EmpId']/PageCtlName.
        ''' </summary>
        Private Sub ProcAsgnCaptn(ByRef xmlDoc As XmlDocument, ByVal DView As DataView)
            Dim strFLDprefix As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            Try
                Dim I As Integer
                Dim strQry As String
                Dim slt As XmlNode
                Dim xnlist As XmlNodeList
                For I = 0 To DView.Count - 1
                    strQry = "DETAIL/Table" & "[" & "PageCtlName='" & Mid(DView.Item(I)("Name"), strFLDprefix.Length + 2) & "'" & "]" & "/PageCtlName"
                    slt = xmlDoc.SelectSingleNode(strQry)
                    ' Rows with no matching control, or with no PageCtlCaption next to it, are
                    ' skipped silently. Only the first caption node is updated.
                    If IsNothing(slt) = False Then
                        xnlist = slt.ParentNode.SelectNodes("PageCtlCaption")
                        If xnlist.Count > 0 Then
                            xnlist.Item(0).InnerText = DView.Item(I)("Value")
                        End If
                    End If
                Next
            Catch
                Throw
            End Try
        End Sub

        ''' <summary>
        ''' Each label gets its caption from FnAsgnCaptn, given a default English text, the control
        ''' key and a resource lookup keyed by page code, "_" and that key in the current language.
        ''' </summary>
        Private Sub ProcAsgnValToCaptn(ByRef xmlDoc As XmlDocument)
            Try
                Dim StrPgCode As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
                LTXTPGCaption.Text = FnAsgnCaptn(xmlDoc, "User Leave UnBlock", "PGCaption", objTdll.FNReadResource(StrPgCode & "_" & "PGCaption", strlang, "CAPTION"))
                LCHKBlocked.Text = FnAsgnCaptn(xmlDoc, "Blocked", "Blocked", objTdll.FNReadResource(StrPgCode & "_" & "Blocked", strlang, "CAPTION"))
                LTXTDefaultRoleId.Text = FnAsgnCaptn(xmlDoc, "Default RoleId", "DefaultRoleId", objTdll.FNReadResource(StrPgCode & "_" & "DefaultRoleId", strlang, "CAPTION"))
                LTXTEmpId.Text = FnAsgnCaptn(xmlDoc, "EmpId", "EmpId", objTdll.FNReadResource(StrPgCode & "_" & "EmpId", strlang, "CAPTION"))
                LTXTUsrID.Text = FnAsgnCaptn(xmlDoc, "User Id", "UsrID", objTdll.FNReadResource(StrPgCode & "_" & "UsrID", strlang, "CAPTION"))
                LTXTUsrName.Text = FnAsgnCaptn(xmlDoc, "User Name", "UsrName", objTdll.FNReadResource(StrPgCode & "_" & "UsrName", strlang, "CAPTION"))
                LTXTBrId.Text = FnAsgnCaptn(xmlDoc, "Branch Id", "BrId", objTdll.FNReadResource(StrPgCode & "_" & "BrId", strlang, "CAPTION"))
                LTTDFromDate_TEXT.Text = FnAsgnCaptn(xmlDoc, "From Date", "FromDate", objTdll.FNReadResource(StrPgCode & "_" & "FromDate", strlang, "CAPTION"))
                LTTDToDate_TEXT.Text = FnAsgnCaptn(xmlDoc, "To Date", "ToDate", objTdll.FNReadResource(StrPgCode & "_" & "ToDate", strlang, "CAPTION"))
                LCBOBlockStatus.Text = FnAsgnCaptn(xmlDoc, "Reason for Block", "BlockStatus", objTdll.FNReadResource(StrPgCode & "_" & "BlockStatus", strlang, "CAPTION"))
            Catch
                Throw
            End Try
        End Sub

        ''' <summary>
        ''' Handles the Get Draft (G), History (H) and Get Unauthorised (U) tool codes; any other
        ''' code does nothing. An audit row is written unless the call comes from the message page.
        ''' From view mode (operation tag "V"), the code is stored and the add page is opened;
        ''' otherwise the matching load runs in place and state is saved.
        ''' </summary>
        Private Function FnGHUToolBarAction(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False)
            Try
                Dim StrAcr As String
                Dim StrMnuId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
                Dim StrMnuPath As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
                Dim StrMPTag As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
                StrAcr = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
                If ToolTxt.Value.Trim() = "G" Then
                    If Not blnFrmShowMsg Then
                        ' The audit entry carries the session's unique id, user id, page code and
                        ' today's date formatted with Global_asax.DateFormat.
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetDraft")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        'so that next Get It may not open Draft Tab
                        Session.Add(StrMnuPath & "CALLED", "G")
                        FnChangeColValues("evOprtnTag", "G")
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMnuId & "&SCR=" & StrMnuPath & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrMPTag) & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMnuId & "&SCR=" & StrMnuPath & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrMPTag), False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", "G")
                        ProcGetDraftAction()
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                    End If

                ElseIf ToolTxt.Value.Trim = "H" Then
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "History")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        'so that Next Get It may not open History Tab
                        Session.Add(StrMnuPath & "CALLED", "H")
                        FnChangeColValues("evOprtnTag", "H")
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMnuId & "&SCR=" & StrMnuPath & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrMPTag) & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMnuId & "&SCR=" & StrMnuPath & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrMPTag), False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", "H")
                        ProcGetHistoryAction()
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                    End If
                ElseIf ToolTxt.Value.Trim = "U" Then
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetUnauthorised")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        'so that next Get It may not open the Unauthorized Tab
                        Session.Add(StrMnuPath & "CALLED", "U")
                        FnChangeColValues("evOprtnTag", "U")
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMnuId & "&SCR=" & StrMnuPath & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrMPTag) & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMnuId & "&SCR=" & StrMnuPath & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrMPTag), False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", "U")
                        ProcGetUnauthorised()
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                    End If
                End If
            Catch
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Looks up the screen code typed into txtGetIt (upper-cased) for the current user and job
        ''' role. When the lookup returns Nothing, focus goes back to the box and nothing else
        ''' happens.
        ''' </summary>
        Private Function FnGetIt()
            Try
                Dim StrMnuPath As String = Request.Form("txtGetIt").ToUpper
                Dim strValues As New Collection
                strValues = objUIFunctions.FnGetItCommon(StrMnuPath, FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), Session("evUsrId"), Session("evJobRole"))
                If IsNothing(strValues) Then
                    SetFocus("txtGetIt")
                    Exit Function
                End If
                Session("BtnTriggered") = "btnGetIt"
                ' HasValues is compared with -1, the VB value of True. HdnPageQryStrVal is briefly
                ' rebuilt as MnuId|ScreenId|MenuPath|AccessRights and restored at the end, so this
                ' page keeps its own context.
                If strValues.Item("HasValues") = -1 Then
                    Dim StrTempHdnValues As String = HdnPageQryStrVal.Value
                    HdnPageQryStrVal.Value = strValues.Item("MnuId") + "|"
                    HdnPageQryStrVal.Value += strValues.Item("ScreenId") + "|"
                    HdnPageQryStrVal.Value += strValues.Item("MenuPath") + "|"
                    HdnPageQryStrVal.Value += strValues.Item("AccessRights")
                    ' The CALLED entry joins acronym, screen type, mode and key fields with
                    ' StrSeperator for the target screen, and PrntTlBarAXN keeps the mode on its
                    ' own.
                    Session.Item(strValues.Item("ScreenId") & "CALLED") = strValues.Item("ScrAcronym") + StrSeperator
                    Session.Item(strValues.Item("ScreenId") & "CALLED") += strValues.Item("ScrType") + StrSeperator
                    Session.Item(strValues.Item("ScreenId") & "CALLED") += strValues.Item("Mode") + StrSeperator
                    Session.Item(strValues.Item("ScreenId") & "CALLED") += strValues.Item("KeyFields")
                    Session.Item(strValues.Item("ScreenId") & "PrntTlBarAXN") = strValues.Item("Mode")
                    ' PageType is used both as a startup script (EV and N types, when SplitLength
                    ' is over 1) and as a redirect URL (all other cases). The EV type also sets
                    ' Session evScrType.
                    If strValues.Item("SplitLength") > 1 Then
                        Select Case UCase(strValues.Item("ScrType"))
                            Case "EV"
                                Session("evScrType") = "EV"
                                RegisterStartupScript("OpenNewWindow", strValues.Item("PageType"))
                            Case "N"
                                RegisterStartupScript("OpenNewWindow", strValues.Item("PageType"))
                            Case Else
                                Response.Redirect(strValues.Item("PageType"), False)
                        End Select
                    Else
                        Response.Redirect(strValues.Item("PageType"), False)
                    End If
                    HdnPageQryStrVal.Value = StrTempHdnValues
                End If
            Catch
                Throw
            End Try
        End Function
        ''' <summary>
        ''' Updates the INNERTEXT item of every ColnEntVar collection whose NAME matches; a name
        ''' with no match changes nothing. A keyed item in a Collection cannot be reassigned, so it
        ''' is removed and added again. With Append, the new value is joined to the old one, for
        ''' example "AB" and "C" give "ABC".
        ''' </summary>
        Public Function FnChangeColValues(ByVal ItemName As String, ByVal ItemValue As String, Optional ByVal Append As Boolean = False)
            Try
                Dim intI As Integer
                Dim ColInnerText As Object
                For intI = 0 To UBound(ColnEntVar)
                    If ColnEntVar(intI)("NAME") = ItemName Then
                        ColInnerText = ColnEntVar(intI)("INNERTEXT")
                        ColnEntVar(intI).Remove("INNERTEXT")
                        If Append Then
                            ColnEntVar(intI).Add(ColInnerText + ItemValue, "INNERTEXT")
                        Else
                            ColnEntVar(intI).Add(ItemValue, "INNERTEXT")
                        End If
                    End If
                Next
            Catch
                Throw
            End Try
        End Function

#End Region

#End Region

    End Class

End Namespace
