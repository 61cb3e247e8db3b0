' Handles the toolbar and navigation actions of the UI mapping view page: cancel, clear, edit,
' add, main-page open, first view load, get draft, get history, get unauthorised and GetIt. The
' actions share two ViewState flags, ClrKeyFlds and ClrNonKeyFlds. Edit, add, view-open and cancel
' set these flags, and ProcClearAction reads them to decide what to empty. The hidden field
' HdnPageQryStrVal holds four pipe-separated parts: menu id, screen id, menu path and access
' rights. These parts are read by position to build redirect query strings. Before any redirect to
' another page, AsgnEntColintoStorage and AsgnDsfldsintoSession run so the target page can pick up
' the current state.
Imports WELNONOFRW.FRW
Namespace WELNONO
Partial Class UL_UIMapping_View
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Returns the page to its starting state. Parent-frame controls are cleared only when this is
    ''' not a child page. Status labels and their matching ev columns are blanked, and Xml2 is
    ''' hidden. Both clear flags are set True, so a later ProcClearAction empties both key and
    ''' non-key fields.
    ''' </summary>
    Private Sub ProcCancelAction()
        Try
            If IsChildPage = False Then
                FnClearParentFrmCtls()
                FnClearParentFrmKeyCtls()
            End If
            sbRecStatus.InnerText = ""
            sbRecModifiedStatus.InnerText = ""
            sbModifiedBy.InnerText = "" : sbModifiedDate.InnerText = ""
            FnChangeColValues("evRecStatus", "", False)
            FnChangeColValues("evRecModifiedStatus", "", False)
            FnChangeColValues("evModifiedBy", "", False)
            FnChangeColValues("evModifiedDate", "", False)
            Xml2.Visible = False
            ViewState("ClrKeyFlds") = True 'setting bln of key fld 
            ViewState("ClrNonKeyFlds") = True 'setting bln of non key fld
            ViewState("FocusToCtrl") = Nothing 'setting to focus ctrl
            ' The key is the screen id plus "PrntTlBarAXN", so screen "S01" uses
            ' "S01PrntTlBarAXN"; this drops the stored previous toolbar action for that screen.
            Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + "PrntTlBarAXN") = Nothing 'resetting the parent's status
            ViewState("OMTaskGroup") = ViewState("DefaultOMTask")
            ' The default task script is registered again only when one was stored. In this
            ' late-bound comparison VB treats an empty string as equal to Nothing, so an empty
            ' string is also skipped.
            If ViewState("OMTaskGroup") <> Nothing Then
                ' True routes the script to the "DefaultOMTask" key, not the "OMTask" key.
                ProcRegStartOMTask(ViewState("OMTaskGroup"), True)
            End If
            FnChangeColValues("evTaskName", "", False) 'this kept in own head
            FnClearCtls() 'clear controls of the page
            FnClearDataset() 'clear display records dataset of the page
            FnClearKeyCtls() 'clear controls of the page of key fld
            FnShowNonKeyFlds(False, True)
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Clears only the field groups whose ViewState flag is True. After edit or view-open both
    ''' flags are False, so only the dataset is cleared. After add, only the non-key fields are
    ''' cleared.
    ''' </summary>
    Private Sub ProcClearAction()
        Try
            ' If the flag was never stored, Nothing compares as False, so the key fields are left
            ' alone.
            If ViewState("ClrKeyFlds") = True Then
                FnClearKeyCtls() 'clear controls of the page
                If IsChildPage = False Then
                    FnClearParentFrmKeyCtls()
                End If
                ' Focus moves to the first control only if no "focus" script has been registered
                ' yet in this request, for example by SetFocus. Because the key branch runs first,
                ' it gets the first chance to set focus.
                If Not IsStartupScriptRegistered("focus") Then
                    FnFocusToFirstKCtl()
                End If
            End If
            If ViewState("ClrNonKeyFlds") = True Then
                FnClearCtls() 'clear controls of the page
                If IsChildPage = False Then
                    FnClearParentFrmCtls()
                End If
                If Not IsStartupScriptRegistered("focus") Then
                    FnFocusToFirstCtl()
                End If
            End If
            FnClearDataset() 'clear display records dataset of the page
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Runs only when FnRetValues returns "-1". Any other value shows a message page built from the
    ''' trimmed toolbar tag. On success both flags become False, so a following Clear keeps the
    ''' loaded values.
    ''' </summary>
    Private Sub ProcEditAction()
        Try
            Dim RetVal = FnRetValues() 'For Get the func values
            If RetVal <> "-1" Then 'Checking the return value 
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                If FnRtnColValue("evRecModifiedStatus") = "Y" Then
                    ' For a modified record the toolbar hidden value gets the action tag plus
                    ' "#D|Y". For example, tag "E" gives "E#D|Y".
                    HdnDynTlBrChange.Value = ToolTxt.Value + "#D|" + "Y"
                End If
                FnRetriveFromDs() 'Retrive from DataSet
                ViewState("ClrKeyFlds") = False 'setting after updating 
                ViewState("ClrNonKeyFlds") = False 'setting after updating
                FnShowNonKeyFlds(True, True)
                FnEnableBtnCtls(True)
            End If
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Unlike edit, this clears the page controls before reloading from the dataset. It leaves
    ''' ClrNonKeyFlds True, so a later Clear empties the non-key entries and keeps the key values.
    ''' </summary>
    Private Sub ProcAddAction()
        Try
            Dim RetVal = FnRetValues() 'For Get the func values
            If RetVal <> "-1" Then 'Checking the return value 
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                If IsChildPage = False Then
                    FnClearParentFrmCtls()
                End If
                FnClearCtls() 'clear controls of the page
                FnRetriveFromDs() 'Retrive from DataSet
                ViewState("ClrKeyFlds") = False 'setting after updating 
                ViewState("ClrNonKeyFlds") = True 'setting after updating
                FnShowNonKeyFlds(True, True)
                FnEnableBtnCtls(True)
            End If
        Catch
            Throw
        End Try

    End Sub
    ''' <summary> Main Page Open Action called from Tool Bar Click </summary>
    Private Sub ProcMainPgOpenAction()
        Try
            Dim strMID, strMPT, strSCR, strACR As String
            Dim RetVal
            ' The parts are read in the same order that FnGetIt writes them: 1 menu id, 2 screen
            ' id, 3 menu path, 4 access rights.
            strMID = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            strSCR = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            strMPT = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            strACR = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
            RetVal = FnRetValues() 'For Get the func values
            If RetVal <> "-1" Then 'Checking the return value 
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                ' DoLdCMenu is set to "N" when validation fails and to "Y" just before
                ' redirecting.
                ViewState("DoLdCMenu") = "N"
                Exit Sub
            End If
            ' The entity columns and dataset fields are stored first so the opened page can
            ' restore them after the redirect.
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()
            ViewState("DoLdCMenu") = "Y"
            If IsChildPage = True Then
                ' Only MPT is URL-encoded. For example, "Main > View" becomes "Main+%3e+View".
                ' Passing False to Redirect does not end the response, so the rest of the request
                ' still runs.
                Response.Redirect(StrOpenPageName & "?ACR=" & strACR & "&MID=" & strMID & "&SCR=" & strSCR & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPT) & "&CHILD=YES", False)
            Else
                Response.Redirect(StrOpenPageName & "?ACR=" & strACR & "&MID=" & strMID & "&SCR=" & strSCR & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPT), False)
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary> When Page First Load Open Action called </summary>
    Private Sub ProcViewPgOpenAction()
        ' First-load view: the toolbar tag is set to "V", a toolbar rebuild script is registered
        ' and data is loaded from the dataset. Non-key fields are shown, input and sub controls
        ' are disabled and buttons are enabled, which leaves a read-only screen with working
        ' toolbar buttons.
        Try
            ToolTxt.Value = "V" 'Asign the tool bar action tag
            FnChangeToPreTBAction() 'change to previous tool bar action
            FnRetriveFromDs()
            ViewState("ClrKeyFlds") = False 'setting bools of key fld
            ViewState("ClrNonKeyFlds") = False 'setting bools of non key fld
            FnShowNonKeyFlds(True, False)
            FnEnableCtls(False)
            FnEnableSubCtls(False)
            FnEnableBtnCtls(True)
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Chooses the toolbar screen type. The stored ViewState("ScrType") is used when present;
    ''' otherwise the type is "Y" when the page has a child page and "N" when it does not. With no
    ''' stored type and a child page, the registered script is
    ''' objTB.Build('Y');objTB.fnChangeTBBtn('Y');.
    ''' </summary>
    Private Sub FnChangeToPreTBAction()
        Try
            Dim StrScript As String
            Dim StrScrAction As String
            If ViewState("ScrType") <> Nothing Then
                StrScrAction = ViewState("ScrType")
            Else
                If blnHasChildPage = True Then
                    StrScrAction = "Y"
                Else
                    StrScrAction = "N"
                End If
            End If

            ' The same trimmed value is kept in HdnScrType so it comes back on the next post.
            HdnScrType.Value = Trim(StrScrAction)
            StrScript = "<SCRIPT language='javascript'>objTB.Build('" & Trim(StrScrAction) & "');objTB.fnChangeTBBtn('" & Trim(StrScrAction) & "');</SCRIPT>"
            RegisterStartupScript("ChangeToPreTBAction", StrScript)
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Registers under the key "focus", the same key ProcClearAction checks, so an explicit focus
    ''' set earlier in the request wins over the default first-control focus.
    ''' </summary>
    Private Sub SetFocus(ByVal ctrl As String)
        Try
            Dim StrScript As String = "<SCRIPT language='javascript'>document.getElementById('" + ctrl + "').focus() </SCRIPT>"
            RegisterStartupScript("focus", StrScript)
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' The task group string is itself the script body. Using two keys lets a regular task and the
    ''' default task both be registered in one response; a second registration under the same key is
    ''' ignored.
    ''' </summary>
    Private Sub ProcRegStartOMTask(ByVal strTaskGroup As String, Optional ByVal IsFromPB As Boolean = False)
        Try
            Dim StrScript As String = "<SCRIPT language='javascript'>" + strTaskGroup + "</SCRIPT>"
            If IsFromPB = False Then
                RegisterStartupScript("OMTask", StrScript)
            Else
                RegisterStartupScript("DefaultOMTask", StrScript)
            End If
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Blanks the seven control-attribute columns in every row of TBLOMTASK in place and keeps the
    ''' rows themselves. An empty table makes the loop run zero times.
    ''' </summary>
    Private Sub ProcClearOMTaskDS(ByRef dsFlds As DataSet)
        Try
            Dim intCnt As Integer
            With dsFlds.Tables("TBLOMTASK")
                For intCnt = 0 To .Rows.Count - 1
                    With .Rows(intCnt)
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

    ''' <summary>
    ''' For each view row, the parent prefix is cut from Name. Mid starts at length + 2, which skips
    ''' the menu id and one separator character. For example, parent "M1" and Name "M1_ScrId" give
    ''' "ScrId". The matching DETAIL/Table then gets the row's Value as its first PageCtlCaption.
    ''' Rows with no match, and tables that have no caption node, are skipped.
    ''' </summary>
    Private Sub ProcAsgnCaptn(ByRef xmlDoc As Xml.XmlDocument, ByVal DView As DataView)
        Try
            Dim IntCnt As Integer
            Dim XPthCntrl1 As String
            Dim ControlNode As System.Xml.XmlNode
            Dim strParent As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            Dim xPathCol As Xml.XmlNodeList
            With DView
                For IntCnt = 0 To .Count - 1
                    XPthCntrl1 = "DETAIL/Table[PageCtlName='" & Mid(.Item(IntCnt).Item("Name"), strParent.Length + 2) & "']/PageCtlName"
                    ControlNode = xmlDoc.SelectSingleNode(XPthCntrl1)
                    If IsNothing(ControlNode) <> True Then
                        xPathCol = ControlNode.ParentNode.SelectNodes("PageCtlCaption")
                        If xPathCol.Count > 0 Then
                            xPathCol.Item(0).InnerText = .Item(IntCnt).Item("Value")
                        End If
                    End If
                Next
            End With
        Catch
            Throw
        End Try
    End Sub
    Private Sub ProcAsgnValToCaptn(ByRef xmlDoc As Xml.XmlDocument)
        Try
            Dim strMId As String
            strMId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            ' Each label is set through FnAsgnCaptn with four inputs: an English default, the
            ' control key, the XML document, and the resource looked up under menu id + "_" + key
            ' in the current language.
            LTXTPGCaption.Text = FnAsgnCaptn(xmlDoc, "Business Operations UI Mapping", "PGCaption", objTdll.FNReadResource(strMId & "_PGCaption", strlang, "CAPTION"))
            LTXTScrId.Text = FnAsgnCaptn(xmlDoc, "Screen ID", "ScrId", objTdll.FNReadResource(strMId & "_ScrId", strlang, "CAPTION"))
            LVLBOprtnId.Text = FnAsgnCaptn(xmlDoc, "Operation ID", "OprtnId", objTdll.FNReadResource(strMId & "_OprtnId", strlang, "CAPTION"))
            LVLBOprtnName.Text = FnAsgnCaptn(xmlDoc, "Operation Name", "OprtnName", objTdll.FNReadResource(strMId & "_OprtnName", strlang, "CAPTION"))
            LVLBOptnID.Text = FnAsgnCaptn(xmlDoc, "Option ID", "OptnID", objTdll.FNReadResource(strMId & "_OptnID", strlang, "CAPTION"))
            LVLBGLHeadName.Text = FnAsgnCaptn(xmlDoc, "Option Name", "GLHeadName", objTdll.FNReadResource(strMId & "_GLHeadName", strlang, "CAPTION"))
            LVLBSetlmntId.Text = FnAsgnCaptn(xmlDoc, "Settlement ID", "SetlmntId", objTdll.FNReadResource(strMId & "_SetlmntId", strlang, "CAPTION"))
            LVLBSetlmntGlHeadName.Text = FnAsgnCaptn(xmlDoc, "Settlement Name", "SetlmntGlHeadName", objTdll.FNReadResource(strMId & "_SetlmntGlHeadName", strlang, "CAPTION"))
            LCHKShowApprop.Text = FnAsgnCaptn(xmlDoc, "ShowApprop", "ShowApprop", objTdll.FNReadResource(strMId & "_ShowApprop", strlang, "CAPTION"))
            LCHKChlnPrnt.Text = FnAsgnCaptn(xmlDoc, "Challan Printing", "ChlnPrnt", objTdll.FNReadResource(strMId & "_ChlnPrnt", strlang, "CAPTION"))
            LCHKAutoCr.Text = FnAsgnCaptn(xmlDoc, "AutoCr", "AutoCr", objTdll.FNReadResource(strMId & "_AutoCr", strlang, "CAPTION"))
            LCHKWOAcct.Text = FnAsgnCaptn(xmlDoc, "Without Acct Id", "WOAcct", objTdll.FNReadResource(strMId & "_WOAcct", strlang, "CAPTION"))
        Catch
            Throw
        End Try
    End Sub
    ''' <summary> GetHistory GetDraft GetUnAuthorised button click action </summary>
    ''' <param name="blnFrmShowMsg">Passed arg whether the show msg sub fn is called these action </param>
    Private Function FnGHUToolBarAction(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False)
        ' The G, H and U branches have the same shape. Each writes an audit entry unless called
        ' from the message path. In view mode ("V") it records the action under the screen's
        ' "CALLED" session key, saves state and redirects to the add page. Otherwise it runs the
        ' matching action in place and then saves state. Any other tag does nothing. No return
        ' value is assigned.
        Try
            Dim strMId, strMPT, strSCR, strACR As String
            strMId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            strSCR = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            strMPT = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            strACR = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
            If ToolTxt.Value.Trim = "G" Then 'Checking the get draft button click action 
                If blnFrmShowMsg = False Then
                    ' The audit entry uses today's date with no time, formatted with
                    ' Global_asax.DateFormat.
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now().Date, Global_asax.DateFormat), "GetDraft")
                End If
                If FnRtnColValue("evOprtnTag") = "V" Then    'for grabbing page from html
                    ' Session.Add replaces any earlier value under the same key, so only the
                    ' latest action letter is kept.
                    Session.Add(strSCR + "CALLED", "G")
                    FnChangeColValues("evOprtnTag", "G", False)
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    If IsChildPage = True Then
                        Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMId & "&SCR=" & strSCR & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPT) & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMId & "&SCR=" & strSCR & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPT), False)
                    End If
                Else
                    ' Outside view mode the tag is changed before the action runs, and state is
                    ' saved afterwards so the stored copy reflects the action's result.
                    FnChangeColValues("evOprtnTag", "G", False)
                    ProcGetDraftAction()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                End If
            ElseIf ToolTxt.Value.Trim = "H" Then 'Checking the get history button click action 
                If blnFrmShowMsg = False Then
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now().Date, Global_asax.DateFormat), "History")
                End If
                If FnRtnColValue("evOprtnTag") = "V" Then    'for grabbing page from html
                    Session.Add(strSCR + "CALLED", "H")
                    FnChangeColValues("evOprtnTag", "H", False)
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    If IsChildPage = True Then
                        Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMId & "&SCR=" & strSCR & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPT) & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMId & "&SCR=" & strSCR & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPT), False)
                    End If
                Else
                    FnChangeColValues("evOprtnTag", "H", False)
                    ProcGetHistoryAction()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                End If
            ElseIf ToolTxt.Value.Trim = "U" Then 'Checking the get unauthorised button click action 
                If blnFrmShowMsg = False Then
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now().Date, Global_asax.DateFormat), "GetUnauthorised")
                End If
                If FnRtnColValue("evOprtnTag") = "V" Then    'for grabbing page from html
                    Session.Add(strSCR + "CALLED", "U")
                    FnChangeColValues("evOprtnTag", "U", False)
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    If IsChildPage = True Then
                        Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMId & "&SCR=" & strSCR & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPT) & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMId & "&SCR=" & strSCR & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPT), False)
                    End If
                Else
                    FnChangeColValues("evOprtnTag", "U", False)
                    ProcGetUnauthorised()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                End If
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary> GetIt Button Click Action. redirected to the respective screen </summary>
    Private Function FnGetIt()
        Try
            ' The posted code is upper-cased before lookup, so matching does not depend on the
            ' case the user typed.
            Dim StrGetIt As String = Request.Form("txtGetIt").ToUpper()
            Dim OColl As New Collection
            OColl = objUIFunctions.FnGetItCommon(StrGetIt, FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), Session("evUsrId"), Session("evJobRole"))
            ' When the lookup returns no collection, focus goes back to the GetIt box and nothing
            ' else changes.
            If IsNothing(OColl) = True Then
                SetFocus("txtGetIt")
                Exit Function
            End If
            Session("BtnTriggered") = "btnGetIt" 'btnGetIt

            ' Only a HasValues of -1 leads to navigation; any other value stops after setting
            ' BtnTriggered.
            If OColl("HasValues") = -1 Then
                ' The hidden value is overwritten with the target screen's four parts and restored
                ' at the end. If anything in between throws, the restore does not run.
                Dim StrPreHdnValue As String = HdnPageQryStrVal.Value 'dont remove this because the other might be effected here we reupdate this hdn value because we just used here
                HdnPageQryStrVal.Value = OColl("MnuId") + "|"
                HdnPageQryStrVal.Value += OColl("ScreenId") + "|"
                HdnPageQryStrVal.Value += OColl("MenuPath") + "|"
                HdnPageQryStrVal.Value += OColl("AccessRights")
                'for making child page value for the tab when invoke the get it button
                Session.Item(OColl("ScreenId") & "CALLED") = OColl("ScrAcronym") + StrSeperator        'Session that access to page
                Session.Item(OColl("ScreenId") & "CALLED") += OColl("ScrType") + StrSeperator ' added seperator to differentiate with other fields
                Session.Item(OColl("ScreenId") & "CALLED") += OColl("Mode") + StrSeperator ' added seperator to differentiate with other fields
                Session.Item(OColl("ScreenId") & "CALLED") += OColl("KeyFields") 'Session that screen type (MTCE/KEY)
                Session(OColl("ScreenId") & "PrntTlBarAXN") = OColl("Mode") 'redefine the var of prev tool bar action in the new page that was redirecting
                ' With more than one split part and type EV or N, PageType is registered as a
                ' script that opens a new window; EV also sets evScrType. Every other case treats
                ' PageType as a URL and redirects to it.
                If OColl("SplitLength") > 1 Then
                    Select Case UCase(OColl("ScrType"))
                        Case "EV"
                            Session("evScrType") = "EV"
                            RegisterStartupScript("OpenNewWindow", OColl("PageType"))
                        Case "N"
                            RegisterStartupScript("OpenNewWindow", OColl("PageType"))
                        Case Else
                            Response.Redirect(OColl("PageType"), False)
                    End Select
                Else
                    Response.Redirect(OColl("PageType"), False)
                End If
                HdnPageQryStrVal.Value = StrPreHdnValue 'dont remove this because the other might be effected here we reupdate this hdn value because we just used here
            End If
        Catch
            Throw
        End Try
    End Function

End Class
End Namespace
