' Runs the toolbar actions of the user leave block entry page: cancel, clear, edit, add, opening
' the main or view page, the draft, history and unauthorised actions from the help page, and quick
' navigation through the "get it" box. The actions share two ViewState flags, ClrKeyFlds and
' ClrNonKeyFlds. Cancel, Edit, Add and View set them, and ProcClearAction reads them to decide
' which fields to wipe. Entity values live in the ColnEntVar array of collections and are changed
' by name through FnChangeColValues. Before any redirect, navigating actions save that state with
' AsgnEntColintoStorage and AsgnDsfldsintoSession. Client-side behaviour is sent as startup
' scripts registered under fixed keys.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Data
Imports System.Xml

Namespace WELNONO
Partial Public Class UL_UserLeaveBlock_Add
    Inherits System.Web.UI.Page

#Region "Cancel Action"
    ''' <summary>
    ''' Cancel Button Click Action 
    ''' </summary>
#End Region
    ''' <summary>
    ''' Puts the page back to its initial state. It blanks the status bar and its matching entity
    ''' values, then sets both clear flags so that a later ProcClearAction wipes key and non-key
    ''' fields. Parent form controls are cleared only when this is not a child page.
    ''' </summary>
    Private Sub ProcCancelAction()
        Try

#Region " --CancelActionsCall-- "
            If IsChildPage = False Then
                Me.FnClearParentFrmCtls() '#1
                Me.FnClearParentFrmKeyCtls() '#2
            End If

            ' Each status bar span and its entity entry are blanked as a pair, so the displayed
            ' text and the stored value stay in step.
            Me.sbRecStatus.InnerText = ""
            Me.sbRecModifiedStatus.InnerText = ""
            Me.sbModifiedBy.InnerText = ""
            Me.sbModifiedDate.InnerText = ""
            Me.FnChangeColValues("evRecStatus", "") '#3
            Me.FnChangeColValues("evRecModifiedStatus", "") '#4
            Me.FnChangeColValues("evModifiedBy", "") '#5
            Me.FnChangeColValues("evModifiedDate", "") '#6
            Me.Xml2.Visible = False

#End Region

#Region " --CancelActionSpecificCode-- "
            ' With both flags True, ProcClearAction clears key and non-key controls. Edit, Add and
            ' View set other combinations.
            Me.ViewState("ClrKeyFlds") = True
            Me.ViewState("ClrNonKeyFlds") = True
            Me.ViewState("FocusToCtrl") = Nothing
            ' The session key is the second part of HdnPageQryStrVal followed by "PrntTlBarAXN".
            ' FnGetIt writes a mode under the same pattern, and setting it to Nothing drops any
            ' pending parent toolbar action.
            Session(FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN") = Nothing
            ' Restores the default task group. Because IsFromPB is True, the script is registered
            ' under the "DefaultOMTask" key, and when no default is set no script is registered.
            Me.ViewState("OMTaskGroup") = Me.ViewState("DefaultOMTask")
            If Me.ViewState("OMTaskGroup") <> Nothing Then
                Me.ProcRegStartOMTask(Me.ViewState("OMTaskGroup"), True) '--11
            End If
            Me.FnChangeColValues("evTaskName", "") '#8
            Me.FnClearCtls() '#12
            Me.FnClearDataset() '#13
            Me.FnClearKeyCtls() '#14
            ' Passes False as the first argument, where Edit, Add and View pass True.
            Me.FnShowNonKeyFlds(False, True) '#17

            Exit Sub
#End Region

        Catch
            Throw
        End Try
    End Sub
#Region "Clear Action"
    ''' <summary>
    ''' Clear Button Click Actions 
    ''' </summary>
#End Region
    ''' <summary>
    ''' Clears fields according to the flags left by the previous action. Key fields are cleared
    ''' only when ClrKeyFlds is True, and non-key fields only when ClrNonKeyFlds is True.
    ''' </summary>
    Private Sub ProcClearAction()
        Try

            If Me.ViewState("ClrKeyFlds") = True Then
                Me.FnClearKeyCtls() '#1
                If IsChildPage = False Then
                    Me.FnClearParentFrmKeyCtls() '#2
                End If
                ' Focus is moved only when no "focus" startup script is registered yet. SetFocus
                ' registers under that key, so a focus request made earlier in the same request is
                ' kept.
                If IsStartupScriptRegistered("focus") = False Then
                    Me.FnFocusToFirstKCtl() '#4
                End If
            End If
            If Me.ViewState("ClrNonKeyFlds") = True Then
                Me.FnClearCtls() '#8
                If IsChildPage = False Then
                    Me.FnClearParentFrmCtls() '#9
                End If
                ' The same check repeats, so whichever focus script is registered first in the
                ' request is the one sent to the browser.
                If IsStartupScriptRegistered("focus") = False Then
                    Me.FnFocusToFirstCtl() '#11
                End If
            End If
            ' The dataset is cleared whatever the flags hold.
            Me.FnClearDataset() '#12

            Exit Sub
        Catch
            Throw
        End Try
    End Sub

#Region "Edit Action"
    ''' <summary>
    ''' Edit Button Click Actions 
    ''' </summary>
#End Region
    ''' <summary>
    ''' Loads the record for editing. FnRetValues must return "-1" to continue; any other value
    ''' shows the message page with the current toolbar code and stops.
    ''' </summary>
    Private Sub ProcEditAction()
        Try

            Dim strRetValues As Object
            strRetValues = FnRetValues()
            If strRetValues <> "-1" Then
                Me.FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            End If

            ' When the record is flagged as modified, the toolbar code gets "#D|Y" appended; for
            ' example, a code of "E" gives "E#D|Y".
            If Me.FnRtnColValue("evRecModifiedStatus") = "Y" Then
                Me.HdnDynTlBrChange.Value = ToolTxt.Value & "#D|Y"
            End If
            Me.FnRetriveFromDs() '#15
            ' Both flags False means a Clear after Edit leaves the loaded fields untouched.
            Me.ViewState("ClrKeyFlds") = False
            Me.ViewState("ClrNonKeyFlds") = False
            Me.FnShowNonKeyFlds(True, True) '#16
            Me.FnEnableBtnCtls(True)

            Exit Sub
        Catch
            Throw
        End Try
    End Sub

#Region "Add Action"
    ''' <summary>
    ''' Add Button Click Actions 
    ''' </summary>
#End Region
    ''' <summary>
    ''' Prepares a new entry. It uses the same "-1" guard as Edit, then clears the non-key controls
    ''' and reloads them from the dataset.
    ''' </summary>
    Private Sub ProcAddAction()
        Try
            Dim strRetValues As Object
            strRetValues = FnRetValues()
            If strRetValues <> "-1" Then
                Me.FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            End If

            If IsChildPage = False Then
                Me.FnClearParentFrmCtls() '#1
            End If
            Me.FnClearCtls() '#2
            Me.FnRetriveFromDs() '#9
            ' After Add, a Clear wipes only the non-key fields, so the key values already typed in
            ' are kept.
            Me.ViewState("ClrKeyFlds") = False
            Me.ViewState("ClrNonKeyFlds") = True
            Me.FnShowNonKeyFlds(True, True) '#10
            Me.FnEnableBtnCtls(True)

            Exit Sub
        Catch
            Throw
        End Try
    End Sub
#Region "Main Page Open Actions"
    ''' <summary>
    ''' Main Page Open Actions 
    ''' </summary>
#End Region
    ''' <summary>
    ''' Opens the main page after saving the current state. On a failed guard, DoLdCMenu is set to
    ''' "N" and no redirect happens; on success it is "Y".
    ''' </summary>
    Private Sub ProcMainPgOpenAction()
        Try

            Dim strMenuid As String
            Dim strScrId As String
            Dim strMPgTyp As String
            Dim strACR As String
            Dim strRetValues As Object
            strMenuid = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1)
            strScrId = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 2)
            strMPgTyp = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 3)
            strACR = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 4)
            strRetValues = FnRetValues()
            If strRetValues <> "-1" Then
                Me.FnShowMsgPage(ToolTxt.Value.Trim, False)
                Me.ViewState("DoLdCMenu") = "N"
                Exit Sub
            End If
            ' State is saved before the redirect so the target page can read it from storage and
            ' session.
            Me.AsgnEntColintoStorage() '#3
            Me.AsgnDsfldsintoSession() '#4

            Me.ViewState("DoLdCMenu") = "Y"
            If IsChildPage Then
                ' Redirect with endResponse False, so the current request is not aborted and
                ' finishes its normal lifecycle. Only the MPT value is URL-encoded; for example,
                ' "a b" is sent as "a+b".
                Response.Redirect(Me.StrOpenPageName & "?ACR=" & strACR & "&MID=" & strMenuid & "&SCR=" & strScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPgTyp) & "&CHILD=YES", False)
            Else
                Response.Redirect(Me.StrOpenPageName & "?ACR=" & strACR & "&MID=" & strMenuid & "&SCR=" & strScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPgTyp), False)
            End If
            Exit Sub
        Catch
            Throw
        End Try
    End Sub
#Region "View Page Open Actions"
    ''' <summary>
    ''' View Page Open Actions 
    ''' </summary>
#End Region
    ''' <summary>
    ''' Switches to view mode. ToolTxt is set to "V" before the toolbar script is built, and all
    ''' input controls and sub-controls are disabled while the buttons stay enabled.
    ''' </summary>
    Private Sub ProcViewPgOpenAction()
        Try
            Me.ToolTxt.Value = "V"
            Me.FnChangeToPreTBAction() '--2
            Me.FnRetriveFromDs() '#3
            Me.ViewState("ClrKeyFlds") = False
            Me.ViewState("ClrNonKeyFlds") = False
            Me.FnShowNonKeyFlds(True, False) '#4
            Me.FnEnableCtls(False)
            Me.FnEnableSubCtls(False)
            Me.FnEnableBtnCtls(True)

            Exit Sub
        Catch
            Throw
        End Try
    End Sub

#Region "ChangetoPreTBAction"
    ''' <summary>
    ''' ChangeToPreTBAction 
    ''' </summary>
    ''' <remarks></remarks>
#End Region
    ''' <summary>
    ''' Picks the screen type for the client toolbar: the ViewState ScrType if set, otherwise "Y"
    ''' when the page has a child page, otherwise "N". The value is stored in HdnScrType and passed
    ''' to both objTB calls in the injected script.
    ''' </summary>
    Private Sub FnChangeToPreTBAction()
        Try

            Dim strfn As String
            Dim strscrtypname As String
            If Me.ViewState("ScrType") <> Nothing Then
                strscrtypname = CStr(Me.ViewState("ScrType"))
            ElseIf Me.blnHasChildPage = True Then
                strscrtypname = "Y"
            Else
                strscrtypname = "N"
            End If
            Me.HdnScrType.Value = Trim(strscrtypname)
            strfn = "<SCRIPT language='javascript'>" _
            & "objTB.Build('" & Trim(strscrtypname) & "');objTB.fnChangeTBBtn('" & Trim(strscrtypname) & "');" _
            & "</SCRIPT>"
            ' A fixed key means only one toolbar rebuild script is sent per request.
            Page.RegisterStartupScript("ChangeToPreTBAction", strfn)

            Exit Sub
        Catch
            Throw
        End Try
    End Sub
#Region "SetFocusOnCtcontrol"

#End Region
    ''' <summary>
    ''' Registers the focus script under the "focus" key, which ProcClearAction checks before moving
    ''' focus itself.
    ''' </summary>
    Private Sub SetFocus(ByVal ctrl As String)
        Try

            Dim strfn As String
            strfn = "<SCRIPT language='javascript'>" _
            & "document.getElementById('" & ctrl & "').focus() " _
            & "</SCRIPT>"
            RegisterStartupScript("focus", strfn)

        Catch
            Throw
        End Try
    End Sub

#Region "ProcRegStartOMTask - Register Startup Script for Starting OMTask"
    ''' <summary>
    ''' This Function is to register startup script for starting OMTask
    ''' </summary>
    ''' <remarks></remarks>
#End Region
    ''' <summary>
    ''' Wraps strTaskGroup, which is script text, in script tags. The two keys let a default task
    ''' and another task both be registered in one request.
    ''' </summary>
    Private Sub ProcRegStartOMTask(ByVal strTaskGroup As String, Optional ByVal IsFromPB As Boolean = False)
        Try
            Dim strfn As String
            strfn = "<SCRIPT language='javascript'>" & strTaskGroup & "</SCRIPT>"
            If IsFromPB = False Then
                RegisterStartupScript("OMTask", strfn)
            Else
                RegisterStartupScript("DefaultOMTask", strfn)
            End If

        Catch
            Throw
        End Try
    End Sub
#Region "ProcClearOMTaskDS"
#End Region
    ''' <summary>
    ''' Blanks seven control-setting columns on every row of TBLOMTASK. The rows themselves stay, so
    ''' the row count is unchanged.
    ''' </summary>
    Private Sub ProcClearOMTaskDS(ByRef dsFlds As DataSet)
        Try
            Dim i As Integer
            Dim strRow As DataRow
            For i = 0 To dsFlds.Tables("TBLOMTASK").Rows.Count - 1
                strRow = dsFlds.Tables("TBLOMTASK").Rows(i)
                strRow("CTLID") = ""
                strRow("ENABLE") = ""
                strRow("VISIBLE") = ""
                strRow("READONLY") = ""
                strRow("ROWHIDE") = ""
                strRow("CLEARCTL") = ""
                strRow("FOCUSTOCTRL") = ""
            Next
            Exit Sub
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' For each DataView row, strips from Name the first part of HdnPageQryStrVal plus one
    ''' following character. It finds the DETAIL/Table node whose PageCtlName equals the rest and
    ''' sets that node's first PageCtlCaption to the row's Value. For example, with a first part of
    ''' "ABC", the Name "ABC_Blocked" starts at position 5 and gives "Blocked". Rows with no
    ''' matching node are skipped.
    ''' </summary>
    Private Sub ProcAsgnCaptn(ByRef xmlDoc As System.Xml.XmlDocument, ByVal DView As DataView)
        Dim strPgCtlName As String
        Try
            strPgCtlName = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1)

            Dim len As Integer = DView.Count - 1
            Dim i As Integer
            Dim CtlNodeList As XmlNodeList
            Dim CtlNode As XmlNode
            Dim SrchPattern As String
            Dim SrchStr As String
            For i = 0 To len
                SrchStr = Mid(DView.Item(i).Item("Name"), strPgCtlName.Length + 2)
                SrchPattern = "DETAIL/Table[PageCtlName='" & SrchStr & "']" & "/PageCtlName"
                CtlNode = xmlDoc.SelectSingleNode(SrchPattern)
                If Not IsNothing(CtlNode) Then
                    CtlNodeList = (CtlNode.ParentNode).SelectNodes("PageCtlCaption")
                    If CtlNodeList.Count > 0 Then
                        CtlNodeList.Item(0).InnerText = DView.Item(i).Item("Value")
                    End If
                End If
            Next
            Exit Sub
        Catch
            Throw
        End Try
    End Sub
#Region "AsgnValToCaptn"
#End Region
    ''' <summary>
    ''' Sets each label caption through FnAsgnCaptn. It passes the XML document, a default English
    ''' caption, the control key, and a resource text looked up as "&lt;first part&gt;_&lt;key&gt;"
    ''' in the current language.
    ''' </summary>
    Private Sub ProcAsgnValToCaptn(ByRef xmlDoc As System.Xml.XmlDocument)
        Try

            Dim strScrId As String
            strScrId = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1)
            Me.LTXTPGCaption.Text = FnAsgnCaptn(xmlDoc, "User Leave Block", "PGCaption", objTdll.FNReadResource(strScrId & "_PGCaption", _
            strlang, "CAPTION"))
            Me.LCHKBlocked.Text = FnAsgnCaptn(xmlDoc, "Blocked", "Blocked", objTdll.FNReadResource(strScrId & "_Blocked", _
            strlang, "CAPTION"))
            Me.LTXTDefaultRoleId.Text = FnAsgnCaptn(xmlDoc, "Default RoleId", "DefaultRoleId", objTdll.FNReadResource(strScrId & _
            "_DefaultRoleId", strlang, "CAPTION"))
            Me.LTXTEmpId.Text = FnAsgnCaptn(xmlDoc, "EmpId", "EmpId", objTdll.FNReadResource(strScrId & "_EmpId", strlang, _
            "CAPTION"))
            Me.LTXTUsrID.Text = FnAsgnCaptn(xmlDoc, "User Id", "UsrID", objTdll.FNReadResource(strScrId & "_UsrID", strlang, _
            "CAPTION"))
            Me.LTXTUsrName.Text = FnAsgnCaptn(xmlDoc, "User Name", "UsrName", objTdll.FNReadResource(strScrId & "_UsrName", _
            strlang, "CAPTION"))
            Me.LTXTBrId.Text = FnAsgnCaptn(xmlDoc, "Branch Id", "BrId", objTdll.FNReadResource(strScrId & "_BrId", strlang, _
            "CAPTION"))
            Me.LTTDFromDate_TEXT.Text = FnAsgnCaptn(xmlDoc, "From Date", "FromDate", objTdll.FNReadResource(strScrId & _
            "_FromDate", strlang, "CAPTION"))
            Me.LTTDToDate_TEXT.Text = FnAsgnCaptn(xmlDoc, "To Date", "ToDate", objTdll.FNReadResource(strScrId & "_ToDate", _
            strlang, "CAPTION"))
            Me.LCBOBlockStatus.Text = FnAsgnCaptn(xmlDoc, "Reason for Block", "BlockStatus", objTdll.FNReadResource(strScrId & _
            "_BlockStatus", strlang, "CAPTION"))

        Catch
            Throw
        End Try
    End Sub

    ''#######################################################################################################################################################################################
    ''#######################################################################################################################################################################################
#Region "Toolbar actions raised from the Help page"

    ''' <summary>
    ''' Handles the G, H and U toolbar codes found in ToolTxt; any other code does nothing. Each
    ''' code writes an audit entry unless the call comes from the message page. In view mode ("V"),
    ''' it records the code, persists state and redirects to the add page. In any other mode, it
    ''' runs the matching action in place.
    ''' </summary>
    Private Function FnGHUToolBarAction(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False)
        Try
            Dim strMenuid As String
            Dim strScrId As String
            Dim strMPgTyp As String
            Dim strACR As String

            strMenuid = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1)
            strScrId = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 2)
            strMPgTyp = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 3)
            strACR = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 4)

            If Me.ToolTxt.Value.Trim = "G" Then

                '**** Audit Trail  *****
                If blnFrmShowMsg = False Then
                    ' The audit entry uses the session's UNQID and user, the first hidden value
                    ' part, and today's date formatted with the application date format.
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetDraft")
                End If

                If Me.FnRtnColValue("evOprtnTag") = "V" Then

                    ' Session.Add replaces any earlier value under "<screen id>CALLED", so the
                    ' target page sees only the latest code.
                    Session.Add(strScrId & "CALLED", "G")
                    Me.FnChangeColValues("evOprtnTag", "G")

                    Me.AsgnEntColintoStorage() '-- 1
                    Me.AsgnDsfldsintoSession() ''--2

                    If IsChildPage Then
                        Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMenuid & "&SCR=" & strScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPgTyp) & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMenuid & "&SCR=" & strScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPgTyp), False)
                    End If
                Else
                    ' The operation tag is changed before the action runs, and state is saved
                    ' after it, so the stored values include what the action produced.
                    Me.FnChangeColValues("evOprtnTag", "G")
                    Me.ProcGetDraftAction()
                    Me.AsgnEntColintoStorage() '-- 1
                    Me.AsgnDsfldsintoSession() ''--2
                    Exit Function
                End If

            ElseIf Me.ToolTxt.Value.Trim = "H" Then

                '**** Audit Trail  *****
                If blnFrmShowMsg = False Then
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "History")
                End If

                If Me.FnRtnColValue("evOprtnTag") = "V" Then

                    Session.Add(strScrId & "CALLED", "H")

                    Me.FnChangeColValues("evOprtnTag", "H")

                    Me.AsgnEntColintoStorage() '-- 1
                    Me.AsgnDsfldsintoSession() ''--2

                    If IsChildPage Then
                        Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMenuid & "&SCR=" & strScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPgTyp) & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMenuid & "&SCR=" & strScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPgTyp), False)
                    End If
                Else
                    Me.FnChangeColValues("evOprtnTag", "H")
                    Me.ProcGetHistoryAction()
                    Me.AsgnEntColintoStorage() '-- 1
                    Me.AsgnDsfldsintoSession() ''--2
                    Exit Function

                End If

            ElseIf Me.ToolTxt.Value.Trim = "U" Then

                '**** Audit Trail  *****
                If blnFrmShowMsg = False Then
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetUnauthorised")
                End If

                If Me.FnRtnColValue("evOprtnTag") = "V" Then

                    Session.Add(strScrId & "CALLED", "U")

                    Me.FnChangeColValues("evOprtnTag", "U")

                    Me.AsgnEntColintoStorage() '-- 1
                    Me.AsgnDsfldsintoSession() ''--2

                    If IsChildPage Then
                        Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMenuid & "&SCR=" & strScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPgTyp) & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMenuid & "&SCR=" & strScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPgTyp), False)
                    End If
                Else
                    Me.FnChangeColValues("evOprtnTag", "U")
                    Me.ProcGetUnauthorised()
                    Me.AsgnEntColintoStorage() '-- 1
                    Me.AsgnDsfldsintoSession() ''--2
                    Exit Function

                End If

            End If

            Exit Function
        Catch
            Throw
        End Try

    End Function
#End Region


    ''#######################################################################################################################################################################################
    ''#######################################################################################################################################################################################

#Region "GetIt Action"

    ''' <summary>
    ''' Navigates using the code typed in txtGetIt, which is uppercased and resolved by
    ''' FnGetItCommon for the current screen, user and job role. A Nothing result puts focus back on
    ''' the box; otherwise BtnTriggered is set and navigation happens only when HasValues is -1.
    ''' </summary>
    Private Function FnGetIt()
        Try
            Dim strStore As String
            Dim strest As Collection
            strStore = Request.Form("txtGetIt").ToUpper
            strest = New Collection
            strest = objUIFunctions.FnGetItCommon(strStore, _
                   FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 2), Session("evUsrId"), Session("evJobRole"))
            If IsNothing(strest) Then
                Me.SetFocus("txtGetIt")
                Exit Function
            Else
                Session("BtnTriggered") = "btnGetIt"
                If strest.Item("HasValues") = -1 Then
                    Dim strPriorVal As String
                    ' HdnPageQryStrVal is replaced with the target's menu id, screen id, menu path
                    ' and access rights, joined by "|". It is restored at the end, so this page
                    ' keeps its own values.
                    strPriorVal = Me.HdnPageQryStrVal.Value
                    Me.HdnPageQryStrVal.Value = strest.Item("MnuId") + "|"
                    Me.HdnPageQryStrVal.Value += strest.Item("ScreenId") + "|"
                    Me.HdnPageQryStrVal.Value += strest.Item("MenuPath") + "|"
                    Me.HdnPageQryStrVal.Value += strest.Item("AccessRights")
                    ' The CALLED entry holds acronym, screen type, mode and key fields joined by
                    ' StrSeperator. The mode is also stored as the parent toolbar action for the
                    ' target screen.
                    Session.Item(strest.Item("ScreenId") & "CALLED") = strest.Item("ScrAcronym") + StrSeperator
                    Session.Item(strest.Item("ScreenId") & "CALLED") += strest.Item("ScrType") + StrSeperator
                    Session.Item(strest.Item("ScreenId") & "CALLED") += strest.Item("Mode") + StrSeperator
                    Session.Item(strest.Item("ScreenId") & "CALLED") += strest.Item("KeyFields")
                    Session.Item((strest.Item("ScreenId") & "PrntTlBarAXN")) = strest.Item("Mode")
                    ' When SplitLength is above 1, the EV and N screen types register PageType as
                    ' the "OpenNewWindow" startup script. Every other type, and any SplitLength of
                    ' 1 or less, redirects to PageType.
                    If strest.Item("SplitLength") > 1 Then
                        Select Case UCase(strest.Item("ScrType"))
                            Case "EV"
                                Session.Item("evScrType") = "EV"
                                Page.RegisterStartupScript("OpenNewWindow", strest.Item("PageType"))
                            Case "N"
                                Page.RegisterStartupScript("OpenNewWindow", strest.Item("PageType"))
                            Case Else
                                Response.Redirect(strest.Item("PageType"), False)
                        End Select
                    Else
                        Response.Redirect(strest.Item("PageType"), False)
                    End If
                    Me.HdnPageQryStrVal.Value = strPriorVal
                End If
            End If

            Exit Function
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Change Column Value In Collection"
    ''' <summary>
    ''' Sets INNERTEXT on every ColnEntVar entry whose NAME equals ItemName, not just the first;
    ''' when nothing matches, nothing changes. With Append set, the new value is concatenated to the
    ''' old, so "AB" and "C" give "ABC".
    ''' </summary>
    Public Function FnChangeColValues(ByVal ItemName As String, ByVal ItemValue As String, Optional ByVal Append As Boolean = False)
#End Region
        Try
            Dim i As Integer
            Dim TempValue As Object
            For i = 0 To UBound(ColnEntVar)
                If ColnEntVar(i).Item("NAME") = ItemName Then
                    TempValue = ColnEntVar(i).Item("INNERTEXT")
                    ' A Collection item cannot be replaced in place, so INNERTEXT is removed and
                    ' added back, which moves it to the end of that entry's order.
                    ColnEntVar(i).Remove("INNERTEXT")
                    If Append Then
                        ColnEntVar(i).Add((TempValue + ItemValue), "INNERTEXT")
                    Else
                        ColnEntVar(i).Add(ItemValue, "INNERTEXT")
                    End If

                End If
            Next
            Exit Function
        Catch
            Throw
        End Try
    End Function


    ''#######################################################################################################################################################################################
    ''#######################################################################################################################################################################################
End Class
End Namespace
