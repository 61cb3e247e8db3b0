' Handles toolbar actions for a business-operations UI mapping screen: cancel, clear, edit, add,
' opening the main and view pages, the G/H/U toolbar buttons and the get-it jump box. Cancel,
' Edit, Add and View set the ViewState flags ClrKeyFlds and ClrNonKeyFlds, and ProcClearAction
' reads them to decide which fields to wipe. Screen identity travels in HdnPageQryStrVal as four
' pipe-separated parts (menu id, screen id, menu path, access rights), read back with
' FnRetPageHdnVal by position 1 to 4. Client behaviour is driven by startup scripts registered
' under fixed keys, and redirects pass False so the request keeps running afterwards.
#Region "Imports"

Imports System.Xml
Imports System.Data
Imports System.Web.UI
Imports OM_SysAdmin

Imports TTDataAccess
Imports WELNONOFRW.FRW

#End Region

Namespace WELNONO
Partial Public Class UL_UIMapping_Add
    Inherits System.Web.UI.Page


    'Class level declarations
    Private strlang As String
    ''' <summary>
    ''' Page-level dataset; ProcClearOMTaskDS takes a parameter with the same name, which hides this
    ''' field inside that method.
    ''' </summary>
    Private dsFlds As DataSet
    ''' <summary>
    ''' Decides whether parent-form controls are cleared and whether redirects add CHILD=YES to the
    ''' query string.
    ''' </summary>
    Private IsChildPage As Boolean
    Protected WithEvents btnGetIt As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents Xml2 As System.Web.UI.WebControls.Xml

    ''' <summary>
    ''' Edit writes the toolbar value plus "#D|Y" here when the record is already marked modified.
    ''' </summary>
    Protected WithEvents HdnDynTlBrChange As HtmlControls.HtmlInputHidden
    ''' <summary>
    ''' Holds four pipe-separated parts in the layout FnGetIt builds: menu id, screen id, menu path,
    ''' access rights.
    ''' </summary>
    Protected WithEvents HdnPageQryStrVal As HtmlControls.HtmlInputHidden

    ''' <summary>
    ''' Receives the screen type that FnChangeToPreTBAction passes to the client toolbar.
    ''' </summary>
    Protected WithEvents HdnScrType As HtmlControls.HtmlInputHidden
    Protected WithEvents txtGetIt As System.Web.UI.HtmlControls.HtmlInputText
    ''' <summary>
    ''' Holds the letter of the current toolbar action (for example G, H, U, V), and its trimmed
    ''' value is passed to FnShowMsgPage when validation fails.
    ''' </summary>
    Protected WithEvents ToolTxt As System.Web.UI.HtmlControls.HtmlInputHidden

    ''' <summary>
    ''' Status-bar cells that Cancel blanks together with the matching ev columns.
    ''' </summary>
    Protected WithEvents sbModifiedBy As HTMLControls.HTMLTableCell
    Protected WithEvents sbModifiedDate As HTMLControls.HTMLTableCell
    Protected WithEvents sbRecStatus As HTMLControls.HTMLTableCell
    Protected WithEvents sbRecModifiedStatus As HTMLControls.HTMLTableCell
    ''' <summary>
    ''' Caption labels filled by ProcAsgnValToCaptn.
    ''' </summary>
    Protected WithEvents LCHKAutoCr As System.Web.UI.WebControls.Label
    Protected WithEvents LCHKChlnPrnt As System.Web.UI.WebControls.Label
    Protected WithEvents LCHKShowApprop As System.Web.UI.WebControls.Label
    Protected WithEvents LCHKWOAcct As System.Web.UI.WebControls.Label
    Protected WithEvents LTXTGLHeadName As System.Web.UI.WebControls.Label
    Protected WithEvents LTXTOprtnId As System.Web.UI.WebControls.Label
    Protected WithEvents LTXTOprtnName As System.Web.UI.WebControls.Label
    Protected WithEvents LTXTOptnID As System.Web.UI.WebControls.Label
    Protected WithEvents LTXTScrId As System.Web.UI.WebControls.Label
    Protected WithEvents LTXTSetlmntGlHeadName As System.Web.UI.WebControls.Label
    Protected WithEvents LTXTSetlmntId As System.Web.UI.WebControls.Label
    Protected WithEvents LTXTPGCaption As System.Web.UI.WebControls.Label

    'ProcCancel action
    Private Sub ProcCancelAction()
        ' Resets the screen to its empty state, both on the page and in the stored column values.
        Try
            'While Cancel
            If Not IsChildPage Then
                ' Parent-form controls are cleared only when this page is not opened as a child.
                FnClearParentFrmCtls()
                FnClearParentFrmKeyCtls()
            End If
            'make record status as empty and modified status as 'no'
            sbRecStatus.InnerText = ""
            ' Each status cell is blanked and then its ev column too, so the display and the
            ' stored values agree.
            sbRecModifiedStatus.InnerText = ""
            sbModifiedBy.InnerText = ""
            sbModifiedDate.InnerText = ""
            FnChangeColValues("evRecStatus", "", False)
            FnChangeColValues("evRecModifiedStatus", "", False)
            FnChangeColValues("evModifiedBy", "", False)
            FnChangeColValues("evModifiedDate", "", False)
            Xml2.Visible = False
            ' Both flags True make the next ProcClearAction clear key and non-key fields.
            ViewState("ClrKeyFlds") = True
            ViewState("ClrNonKeyFlds") = True
            ViewState("FocusToCtrl") = Nothing
            'Closing the Child Page
            Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN") = Nothing

            ' Restores the default task group; if one exists it is registered under the
            ' "DefaultOMTask" key because IsFromPB is True.
            ViewState("OMTaskGroup") = ViewState("DefaultOMTask")
            If ViewState("OMTaskGroup") <> Nothing Then
                ProcRegStartOMTask(ViewState("OMTaskGroup"), True)
            End If

            FnChangeColValues("evTaskName", "", False)
            ' Clears non-key controls, the dataset and key controls, then hides the non-key
            ' fields.
            FnClearCtls()
            FnClearDataset()
            FnClearKeyCtls()
            FnShowNonKeyFlds(False, True)
            'end of While Cancel

        Catch
            ' A bare Throw rethrows with the original stack trace; every method here uses this
            ' pattern, so errors reach the caller unchanged.
            Throw
        End Try
    End Sub


    'ProcClear action
    Private Sub ProcClearAction()
        Try
            ' Add leaves key fields kept and non-key fields cleared, Edit and View keep both, and
            ' Cancel clears both.
            If ViewState("ClrKeyFlds") = True Then
                FnClearKeyCtls()
                'clear all parent form key contorls if from shortcut
                If Not IsChildPage Then
                    FnClearParentFrmKeyCtls()
                End If
                ' Focus is set only if no "focus" script is registered yet in this request, so a
                ' focus requested earlier, such as by SetFocus, is not replaced.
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
            ' The dataset is cleared whatever the flags say.
            FnClearDataset()
        Catch
            Throw
        End Try
    End Sub

    'Edit action
    Private Sub ProcEditAction()
        Try
            'Validations   
            Dim strRetVal As Object
            ' FnRetValues returns "-1" to let the action go on; any other value shows a message
            ' and stops before anything changes.
            strRetVal = FnRetValues()
            If strRetVal <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            End If

            'Edit Validations 
            If FnRtnColValue("evRecModifiedStatus") = "Y" Then
                ' Tells the client toolbar that this record is already in a modified state.
                HdnDynTlBrChange.Value = ToolTxt.Value & "#D|Y"
            End If

            FnRetriveFromDs()
            ' Both flags False, so a later Clear keeps the loaded key and non-key values.
            ViewState("ClrKeyFlds") = False
            ViewState("ClrNonKeyFlds") = False
            FnShowNonKeyFlds(True, True)
            FnEnableBtnCtls(True)

        Catch
            Throw
        End Try
    End Sub

    'Add action
    Private Sub ProcAddAction()
        Try
            Dim strRetVal As Object
            strRetVal = FnRetValues()
            If strRetVal <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            End If

            ' Old values are cleared before FnRetriveFromDs loads the new record.
            If IsChildPage = False Then
                FnClearParentFrmCtls()
            End If
            FnClearCtls()

            FnRetriveFromDs()
            ' Keys stay and non-key fields are cleared on the next Clear, ready for a new entry
            ' under the same key.
            ViewState("ClrKeyFlds") = False
            ViewState("ClrNonKeyFlds") = True
            FnShowNonKeyFlds(True, True)
            FnEnableBtnCtls(True)
        Catch
            Throw
        End Try
    End Sub

    'Main Page Open Action
    Private Sub ProcMainPgOpenAction()
        Try
            Dim strMPTillSfx As String
            ' Positions 1 to 4 of the hidden value become MID, SCR, MPT and ACR in the redirect
            ' URL.
            Dim strSessionMPTill As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            Dim strScrId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            strMPTillSfx = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            Dim strACR As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
            Dim strRetVal As Object
            strRetVal = FnRetValues()
            If strRetVal <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                ' DoLdCMenu is "N" when validation fails and "Y" once the state is stored for the
                ' next page.
                ViewState("DoLdCMenu") = "N"
                Exit Sub
            End If
            ' Stores column values and the field dataset before redirecting, so the opened page
            ' can read them back.
            AsgnEntColintoStorage()
            'New Change
            AsgnDsfldsintoSession()
            ViewState("DoLdCMenu") = "Y"

            If (IsChildPage) Then
                ' Only the menu path is URL-encoded: MID "M1", SCR "S1" and MPT "A > B" give
                ' "...&MID=M1&SCR=S1&MPT=A+%3e+B&CHILD=YES". Passing False does not end the
                ' response, so no ThreadAbortException is raised.
                Response.Redirect(StrOpenPageName & "?ACR=" & strACR & "&MID=" & strSessionMPTill & "&SCR=" & strScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPTillSfx) & "&CHILD=YES", False)
            Else
                Response.Redirect(StrOpenPageName & "?ACR=" & strACR & "&MID=" & strSessionMPTill & "&SCR=" & strScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPTillSfx), False)
            End If


        Catch
            Throw
        End Try

    End Sub

    'View Page Open Action
    Private Sub ProcViewPgOpenAction()
        Try

            ' Marks the action as View before the toolbar script is built, then loads the record
            ' with fields shown but controls disabled, which gives a read-only page with working
            ' buttons.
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

    'Change the Toolbar Action(Ex:Edit to Save in Edit Mode)
    Private Sub FnChangeToPreTBAction()
        Try
            Dim strJsStartup As String
            Dim StrScrTypeVal As String
            ' The ScrType stored in ViewState wins; otherwise the value is "Y" when
            ' blnHasChildPage is set and "N" when it is not.
            If ViewState("ScrType") <> Nothing Then
                StrScrTypeVal = ViewState("ScrType")
            ElseIf blnHasChildPage Then
                StrScrTypeVal = "Y"
            Else
                StrScrTypeVal = "N"
            End If
            HdnScrType.Value = Trim(StrScrTypeVal)
            strJsStartup = "<SCRIPT language='javascript'>objTB.Build('" & Trim(StrScrTypeVal) & "');objTB.fnChangeTBBtn('" & Trim(StrScrTypeVal) & "');</SCRIPT>"
            ' The same type goes to the hidden field and to objTB.Build and fnChangeTBBtn on the
            ' client; the fixed key registers this script once per request.
            RegisterStartupScript("ChangeToPreTBAction", strJsStartup)
        Catch
            Throw
        End Try
    End Sub

    'Existing Mode Focus
    Private Sub SetFocus(ByVal ctrl As String)
        Try

            Dim strFocus As String
            ' The control id is placed unchanged into getElementById, so it must be the client id
            ' of the element.
            strFocus = "<SCRIPT language='javascript'>document.getElementById('" & ctrl & "').focus() </SCRIPT>"
            ' A later registration under the same "focus" key is ignored, so the first focus
            ' request in a request wins.
            RegisterStartupScript("focus", strFocus)

        Catch
            Throw
        End Try
    End Sub

    'register the JS Methods to the page which will run automatically
    Private Sub ProcRegStartOMTask(ByVal strTaskGroup As String, Optional ByVal IsFromPB As Boolean = False)
        Try


            Dim strJsStartup As String
            ' strTaskGroup is script text that is run as the page loads.
            strJsStartup = "<SCRIPT language='javascript'>" & strTaskGroup & "</SCRIPT>"
            ' The two keys let a user task and the default task both be registered in one request
            ' without one dropping the other.
            If IsFromPB = False Then
                RegisterStartupScript("OMTask", strJsStartup)
            Else
                RegisterStartupScript("DefaultOMTask", strJsStartup)
            End If

        Catch
            Throw
        End Try
    End Sub

    'While Cancel Making TaskID as null in OMTask Table
    Private Sub ProcClearOMTaskDS(ByRef dsFlds As DataSet)
        Try
            Dim i As Integer
            ' Blanks seven columns in each TBLOMTASK row but keeps the rows; with an empty table
            ' the loop does not run.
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

    'Assign Captions 
    Private Sub ProcAsgnCaptn(ByRef xmlDoc As XmlDocument, ByVal DView As DataView)
        ' Position 1 of the hidden value is the prefix on the names in DView.
        Dim strSearch As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
        Try
            Dim i As Integer
            Dim xmlNodeList As Xml.XmlNodeList
            Dim xmlNode As XmlNode
            Dim schNode As String
            For i = 0 To DView.Count - 1
                ' Mid skips the prefix and one separator character: prefix "M1" (length 2) and
                ' Name "M1_ScrId" give "ScrId", because reading starts at character 4.
                schNode = "DETAIL/Table[PageCtlName='" & Mid(DView.Item(i)("Name"), strSearch.Length + 2) & "']/PageCtlName"
                xmlNode = xmlDoc.SelectSingleNode(schNode)
                ' Names with no matching PageCtlName node are skipped; otherwise the first
                ' PageCtlCaption of that Table node takes the value.
                If Not IsNothing(xmlNode) Then
                    xmlNodeList = xmlNode.ParentNode.SelectNodes("PageCtlCaption")
                    If xmlNodeList.Count > 0 Then
                        xmlNodeList.Item(0).InnerText = DView.Item(i)("Value")
                    End If
                End If

            Next
        Catch
            Throw
        End Try
    End Sub

    'Assign values to captions
    Private Sub ProcAsgnValToCaptn(ByRef xmlDoc As XmlDocument)
        Try
            Dim strSessionMPTill As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            ' Each label gets FnAsgnCaptn's result from xmlDoc, an English default, the control
            ' name and the resource caption read under the key prefix + "_" + control name, the
            ' same prefix that ProcAsgnCaptn strips.
            LTXTPGCaption.Text = FnAsgnCaptn(xmlDoc, "Business Operations UI Mapping", "PGCaption", objTdll.FNReadResource(strSessionMPTill & "_PGCaption", strlang, "CAPTION"))
            LTXTScrId.Text = FnAsgnCaptn(xmlDoc, "Screen ID", "ScrId", objTdll.FNReadResource(strSessionMPTill & "_ScrId", strlang, "CAPTION"))
            LTXTOprtnId.Text = FnAsgnCaptn(xmlDoc, "Operation ID", "OprtnId", objTdll.FNReadResource(strSessionMPTill & "_OprtnId", strlang, "CAPTION"))
            LTXTOprtnName.Text = FnAsgnCaptn(xmlDoc, "Operation Name", "OprtnName", objTdll.FNReadResource(strSessionMPTill & "_OprtnName", strlang, "CAPTION"))
            LTXTOptnID.Text = FnAsgnCaptn(xmlDoc, "Option ID", "OptnID", objTdll.FNReadResource(strSessionMPTill & "_OptnID", strlang, "CAPTION"))
            LTXTGLHeadName.Text = FnAsgnCaptn(xmlDoc, "Option Name", "GLHeadName", objTdll.FNReadResource(strSessionMPTill & "_GLHeadName", strlang, "CAPTION"))
            LTXTSetlmntId.Text = FnAsgnCaptn(xmlDoc, "Settlement ID", "SetlmntId", objTdll.FNReadResource(strSessionMPTill & "_SetlmntId", strlang, "CAPTION"))
            LTXTSetlmntGlHeadName.Text = FnAsgnCaptn(xmlDoc, "Settlement Name", "SetlmntGlHeadName", objTdll.FNReadResource(strSessionMPTill & "_SetlmntGlHeadName", strlang, "CAPTION"))
            LCHKShowApprop.Text = FnAsgnCaptn(xmlDoc, "ShowApprop", "ShowApprop", objTdll.FNReadResource(strSessionMPTill & "_ShowApprop", strlang, "CAPTION"))
            LCHKChlnPrnt.Text = FnAsgnCaptn(xmlDoc, "Challan Printing", "ChlnPrnt", objTdll.FNReadResource(strSessionMPTill & "_ChlnPrnt", strlang, "CAPTION"))
            LCHKAutoCr.Text = FnAsgnCaptn(xmlDoc, "AutoCr", "AutoCr", objTdll.FNReadResource(strSessionMPTill & "_AutoCr", strlang, "CAPTION"))
            LCHKWOAcct.Text = FnAsgnCaptn(xmlDoc, "Without Acct Id", "WOAcct", objTdll.FNReadResource(strSessionMPTill & "_WOAcct", strlang, "CAPTION"))
        Catch
            Throw
        End Try
    End Sub

    'This event method handels all top banner level functions
    Private Function FnGHUToolBarAction(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False) As Object
        Try
            Dim strSessionMPTill As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            Dim strScrId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            Dim strMPTillSfx As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            Dim strACR As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)

            ' G, H and U follow the same pattern: audit the call unless it came from the message
            ' page, then either move to the add page or run the action in place.
            If ToolTxt.Value.Trim = "G" Then
                If Not blnFrmShowMsg Then
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetDraft")
                End If
                ' From View mode ("V") the action letter is saved in Session under the screen id +
                ' "CALLED", state is stored, and the add page is opened to carry it out.
                If FnRtnColValue("evOprtnTag") = "V" Then
                    Session.Add(strScrId & "CALLED", "G")
                    FnChangeColValues("evOprtnTag", "G", False)
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    If (IsChildPage) Then
                        Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strSessionMPTill & "&SCR=" & strScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPTillSfx) & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strSessionMPTill & "&SCR=" & strScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPTillSfx), False)
                    End If
                Else
                    ' Outside View mode the tag is set and the action runs on this page; the
                    ' resulting state is then stored.
                    FnChangeColValues("evOprtnTag", "G", False)
                    ProcGetDraftAction()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()


                End If
            ElseIf ToolTxt.Value.Trim = "H" Then
                If Not blnFrmShowMsg Then
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "History")
                End If
                If FnRtnColValue("evOprtnTag") = "V" Then
                    Session.Add(strScrId & "CALLED", "H")
                    FnChangeColValues("evOprtnTag", "H", False)
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    If (IsChildPage) Then
                        Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strSessionMPTill & "&SCR=" & strScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPTillSfx) & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strSessionMPTill & "&SCR=" & strScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPTillSfx), False)
                    End If
                Else
                    FnChangeColValues("evOprtnTag", "H", False)
                    ProcGetHistoryAction()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()

                End If

            ElseIf ToolTxt.Value.Trim = "U" Then
                If Not blnFrmShowMsg Then
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetUnauthorised")
                End If
                If FnRtnColValue("evOprtnTag") = "V" Then
                    Session.Add(strScrId & "CALLED", "U")
                    FnChangeColValues("evOprtnTag", "U", False)
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    If (IsChildPage) Then
                        Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strSessionMPTill & "&SCR=" & strScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPTillSfx) & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strSessionMPTill & "&SCR=" & strScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPTillSfx), False)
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

    Private Function FnGetIt() As Object
        Try
            ' The jump text is uppercased before lookup.
            Dim strGetIt As String = Request.Form("txtGetIt").ToUpper
            Dim objCol As New Collection
            objCol = objUIFunctions.FnGetItCommon(strGetIt, FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), Session("evUsrId"), Session("evJobRole"))
            ' Nothing from FnGetItCommon means no match was found, so focus returns to the jump
            ' box and nothing else changes.
            If IsNothing(objCol) = True Then
                SetFocus("txtGetIt")
                Exit Function
            End If
            Session("BtnTriggered") = "btnGetIt"
            ' A HasValues of -1 means the target screen was resolved.
            If objCol("HasValues") = -1 Then
                ' The hidden value is rewritten for the target screen in the same four-part
                ' layout, then restored at the end so this page keeps its own identity.
                Dim StrSavePgQueryStrVal As String = HdnPageQryStrVal.Value
                HdnPageQryStrVal.Value = objCol("MnuId") + "|"
                HdnPageQryStrVal.Value += objCol("ScreenId") + "|"
                HdnPageQryStrVal.Value += objCol("MenuPath") + "|"
                HdnPageQryStrVal.Value += objCol("AccessRights")
                ' The target screen's "CALLED" entry holds acronym, type, mode and key fields
                ' joined by StrSeperator.
                Session(objCol("ScreenId") & "CALLED") = objCol("ScrAcronym") + StrSeperator
                Session(objCol("ScreenId") & "CALLED") += objCol("ScrType") + StrSeperator
                Session(objCol("ScreenId") & "CALLED") += objCol("Mode") + StrSeperator
                Session(objCol("ScreenId") & "CALLED") += objCol("KeyFields")
                Session(objCol("ScreenId") & "PrntTlBarAXN") = objCol("Mode")
                ' With SplitLength above 1, types EV and N open a new window through the script in
                ' PageType (EV also sets evScrType); other types, and single-part results,
                ' redirect to PageType as a URL.
                If objCol("SplitLength") > 1 Then
                    Select Case UCase(objCol("ScrType"))
                        Case "EV"
                            Session("evScrType") = "EV"
                            RegisterStartupScript("OpenNewWindow", objCol("PageType"))
                        Case "N"
                            RegisterStartupScript("OpenNewWindow", objCol("PageType"))
                        Case Else
                            Response.Redirect(objCol("PageType"), False)
                    End Select
                Else
                    Response.Redirect(objCol("PageType"), False)
                End If
                ' Runs even after a redirect, because the redirects pass False and the request
                ' goes on.
                HdnPageQryStrVal.Value = StrSavePgQueryStrVal
            End If
        Catch
            Throw
        End Try
    End Function

End Class
End Namespace
