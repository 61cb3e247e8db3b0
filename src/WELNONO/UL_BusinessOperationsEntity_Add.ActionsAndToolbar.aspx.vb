' Handles the toolbar actions of a data-entry page: delete, cancel, clear, edit, add, opening in
' main or view mode, and fetching drafts, history or unauthorised records. Most actions call a
' framework fetch or delete function and treat the result "-1" as success. On any other result
' they show the message page; on success they reload the controls from the dataset. The edit, add,
' cancel and view paths set the ViewState flags ClrKeyFlds and ClrNonKeyFlds, which
' ProcClearAction later reads to decide what to clear. Screen parameters come from
' HdnPageQryStrVal through FnRetPageHdnVal, positions 1 to 4 (module, screen name, menu parameter,
' access code). Client behaviour comes from startup scripts under fixed keys, so a key that is
' already registered in a request blocks later scripts with that key.
Imports System.Data.SqlClient
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports System.Web
Imports System.Web.HttpServerUtility
Imports System.Web.UI.HtmlControls
Imports WELNONOFRW.FRW
Imports WELNONOFRW
Imports System.Xml
Imports Resources
Imports System.Reflection
Imports System.ComponentModel
Imports System.Resources
Imports System.Threading


Namespace WELNONO
 Partial Public Class UL_BusinessOperationsEntity_Add
  Inherits System.Web.UI.Page

#Region "Created Objects"
#End Region

#Region "Controls"
#End Region

#Region "Created Function/Procedure"

  ''' <summary>
  ''' Deletes the current record through FnDeleteValues, then either reports the failure or reloads
  ''' the page and shows the "N" message.
  ''' </summary>
  Private Sub ProcDeleteAction()
    Try
      Dim decErr As Object = FnDeleteValues()
      ' Any result other than "-1" counts as a failure, and the message page is keyed by the
      ' trimmed toolbar code in ToolTxt.
      If decErr <> "-1" Then
        FnShowMsgPage(ToolTxt.Value.Trim, False)
      Else
        FnRetriveFromDs()

        ' The success marker is placed in the hidden field before the message page is requested.
        HdnErrMsgTxt.Value = "-1"
        FnShowMsgPage("N", True)
      End If
    Catch Exp As Exception
      Throw
    End Try
  End Sub

  ''' <summary>
  ''' Returns the page to its empty starting state: status labels and their columns are blanked,
  ''' Xml2 is hidden, and the default OM task script is registered again.
  ''' </summary>
  Private Sub ProcCancelAction()
    Try
      'Descritpion : It is used to original record,which are authorised.
      If IsChildPage = False Then
        FnClearParentFrmCtls()
        FnClearParentFrmKeyCtls()
      End If
      sbRecStatus.InnerText = ""
      sbRecModifiedStatus.InnerText = ""
      sbModifiedBy.InnerText = ""
      sbModifiedDate.InnerText = ""
      ' The status columns are blanked in the column store as well as on the labels, so the two
      ' stay in step.
      FnChangeColValues("evRecStatus", "", False)
      FnChangeColValues("evRecModifiedStatus", "", False)
      FnChangeColValues("evModifiedBy", "", False)
      FnChangeColValues("evModifiedDate", "", False)
      Xml2.Visible = False
      ' Both flags set to True make the next ProcClearAction clear both key and non-key controls.
      ViewState("ClrKeyFlds") = True
      ViewState("ClrNonKeyFlds") = True
      ViewState("FocusToCtrl") = Nothing
      ' The session key is the screen name plus a suffix, so a screen named "ABC" clears
      ' "ABCPrntTlBarAXN".
      Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + "PrntTlBarAXN") = Nothing

      'Descritpion : It is used to Register the OMTask as found in view state.
      ViewState("OMTaskGroup") = ViewState("DefaultOMTask")
      ' DefaultOMTask is copied first, so when it holds nothing no script is registered; otherwise
      ' it goes out under the "DefaultOMTask" key because IsFromPB is True.
      If (ViewState("OMTaskGroup") <> Nothing) Then
        ProcRegStartOMTask(ViewState("OMTaskGroup"), True)
      End If

      FnChangeColValues("evTaskName", "", False)
      ' Controls, dataset and key controls are cleared before the non-key fields are hidden with
      ' FnShowNonKeyFlds(False, True).
      FnClearCtls()
      FnClearDataset()
      FnClearKeyCtls()
      FnShowNonKeyFlds(False, True)
    Catch Exp As Exception
      Throw
    End Try
  End Sub

  ''' <summary>
  ''' Clears the controls according to the flags set by the other actions: after Edit, both flags
  ''' are False and only the dataset is cleared; after Add, only non-key controls are cleared; after
  ''' Cancel, both groups are cleared.
  ''' </summary>
  Private Sub ProcClearAction()
    Try
      'Description : This function is used to reset the dataset.
      If ViewState("ClrKeyFlds") = True Then
        FnClearKeyCtls()
        If IsChildPage = False Then
          FnClearParentFrmKeyCtls()
        End If
        ' A "focus" script registered earlier in the request wins over focusing the first key
        ' control.
        If IsStartupScriptRegistered("focus") = False Then
          FnFocusToFirstKCtl()
        End If
      End If
      If ViewState("ClrNonKeyFlds") = True Then
        FnClearCtls()
        If IsChildPage = False Then
          FnClearParentFrmCtls()
        End If
        ' The same check is made here, so focus moves to the first non-key control only if no
        ' focus script exists yet.
        If IsStartupScriptRegistered("focus") = False Then
          FnFocusToFirstCtl()
        End If
      End If
      ' The dataset is cleared whatever the flags hold.
      FnClearDataset()
    Catch Exp As Exception
      Throw
    End Try
  End Sub

  ''' <summary>
  ''' Loads the record for editing; a failed fetch shows the message page and stops before any
  ''' control changes.
  ''' </summary>
  Private Sub ProcEditAction()
    Try
      Dim decErr As Object = FnRetValues()
      If decErr <> "-1" Then
        FnShowMsgPage(ToolTxt.Value.Trim, False)
        Exit Sub
      End If
      ' For a record with a pending modification, the toolbar change code becomes the action plus
      ' "#D|Y", so ToolTxt "E" gives "E#D|Y".
      If FnRtnColValue("evRecModifiedStatus") = "Y" Then
        HdnDynTlBrChange.Value = ToolTxt.Value & "#" & "D|Y"
      End If
      FnRetriveFromDs()
      ' Both flags False means a later clear keeps the loaded values.
      ViewState("ClrKeyFlds") = False
      ViewState("ClrNonKeyFlds") = False
      FnShowNonKeyFlds(True, True)
      FnEnableBtnCtls(True)
    Catch Exp As Exception
      Throw
    End Try
  End Sub

  ''' <summary>
  ''' Loads values for a new record, blanking the non-key controls (also the parent form's when this
  ''' isn't a child page) before FnRetriveFromDs fills them.
  ''' </summary>
  Private Sub ProcAddAction()
    Try
      Dim decErr As Object = FnRetValues()
      If decErr <> "-1" Then
        FnShowMsgPage(ToolTxt.Value.Trim, False)
        Exit Sub
      End If
      If IsChildPage = False Then
        FnClearParentFrmCtls()
      End If
      FnClearCtls()

      FnRetriveFromDs()
      ' Key fields are kept on a later clear, but non-key fields are cleared.
      ViewState("ClrKeyFlds") = False
      ViewState("ClrNonKeyFlds") = True
      FnShowNonKeyFlds(True, True)
      FnEnableBtnCtls(True)
    Catch Exp As Exception
      Throw
    End Try
  End Sub

  ''' <summary>
  ''' Opens the page from the main screen; on success it saves the entity columns and dataset
  ''' fields, then falls into the view-mode setup.
  ''' </summary>
  Private Sub ProcMainPgOpenAction()
    Try
      'This procedure registers the OM tasks as given for the Screen Displayed.
      Dim [Module] As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
      Dim ScreenName As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
      Dim MnuParam As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
      Dim AcrId As String
      Dim decErr As Object
      AcrId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
      decErr = FnRetValues()
      If decErr <> "-1" Then
        FnShowMsgPage(ToolTxt.Value.Trim, False)
        ' DoLdCMenu records whether the fetch succeeded: "N" on failure here, "Y" below.
        ViewState("DoLdCMenu") = "N"
        Exit Sub
      End If
      ' Storage and session are filled before ProcViewPgOpenAction so that view mode works on the
      ' saved state.
      AsgnEntColintoStorage()
      AsgnDsfldsintoSession()
      ViewState("DoLdCMenu") = "Y"
      ProcViewPgOpenAction()
    Catch Exp As Exception
      Throw
    End Try
  End Sub

  ''' <summary>
  ''' Puts the page in read-only view mode: the action becomes "V", the toolbar is rebuilt on the
  ''' client, and data and sub controls are disabled while buttons stay enabled.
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
    Catch Exp As Exception
      Throw
    End Try
  End Sub

  ''' <summary>
  ''' Chooses the screen type sent to the client toolbar: the ViewState("ScrType") value when set,
  ''' otherwise "Y" for a page with a child page and "N" for one without.
  ''' </summary>
  Private Sub FnChangeToPreTBAction()
    Try
      Dim StrScrType As String
      Dim StrExec As String
      If ViewState("ScrType") <> Nothing Then
        StrScrType = CType(ViewState("ScrType"), String)
      Else
        If blnHasChildPage Then
          StrScrType = "Y"
        Else
          StrScrType = "N"
        End If
      End If
      HdnScrType.Value = Trim(StrScrType)
      ' With no ScrType and a child page, the script calls objTB.Build('Y') and then
      ' objTB.fnChangeTBBtn('Y').
      StrExec = "<SCRIPT language='javascript'>objTB.Build('" + Trim(StrScrType) + "');objTB.fnChangeTBBtn('" + Trim(StrScrType) + "');</SCRIPT>"
      ' A fixed key means only the first toolbar script of a request is emitted.
      RegisterStartupScript("ChangeToPreTBAction", StrExec)
    Catch Exp As Exception
      Throw
    End Try
  End Sub

#End Region

#Region "Created Functions/Sub Controls"
#Region " Set Focus "
  ''' <summary>
  ''' Emits a script that focuses the client element whose id is ctrl, under the "focus" key that
  ''' ProcClearAction checks.
  ''' </summary>
  Private Sub SetFocus(ByVal ctrl As String)
    Try
      Dim StrExec As String
      StrExec = "<SCRIPT language='javascript'>" & "document.getElementById('" + ctrl + "').focus() " & "</SCRIPT>"
      RegisterStartupScript("focus", StrExec)
    Catch Exp As Exception
      Throw
    End Try
  End Sub
#End Region

#Region "Function to Register Start OMTask"
  ''' <summary>
  ''' Wraps the given script text in a script tag; the two keys let a default task script and a
  ''' later task script both be emitted in the same request.
  ''' </summary>
  Private Sub ProcRegStartOMTask(ByVal strTaskGroup As String, Optional ByVal IsFromPB As Boolean = False)
    Try
      'Description : IsFromPB- if function is called from PageBuild then it is True
      Dim StrExec As String
      StrExec = "<SCRIPT language='javascript'>" & strTaskGroup & "</SCRIPT>"
      If IsFromPB = False Then
        RegisterStartupScript("OMTask", StrExec)
      Else
        RegisterStartupScript("DefaultOMTask", StrExec)
      End If
    Catch Exp As Exception
      Throw
    End Try
  End Sub
#End Region

#Region "Function to Clear OMTASK DataSet"
  ''' <summary>
  ''' Blanks seven columns in every row of TBLOMTASK, keeping the rows themselves; an empty table is
  ''' left unchanged, and a missing table or column throws, which is rethrown.
  ''' </summary>
  Private Sub ProcClearOMTaskDS(ByRef dsFlds As DataSet)
    Try
      'Description : It is used to initialise the Dataset which is used for the defining OMTask.
      Dim DvRow As DataRow
      Dim Cnt As Integer
      For Cnt = 0 To dsFlds.Tables("TBLOMTASK").Rows.Count - 1
        DvRow = dsFlds.Tables("TBLOMTASK").Rows(Cnt)
        DvRow("CTLID") = ""
        DvRow("ENABLE") = ""
        DvRow("VISIBLE") = ""
        DvRow("READONLY") = ""
        DvRow("ROWHIDE") = ""
        DvRow("CLEARCTL") = ""
        DvRow("FOCUSTOCTRL") = ""
        DvRow = Nothing
      Next
    Catch Exp As Exception
      Throw
    End Try
  End Sub
#End Region

#Region "Function to assign Caption "

  ''' <summary>
  ''' Copies caption values from the view into the XML control list: each Name loses the module
  ''' prefix and one separator, and the rest is matched against PageCtlName.
  ''' </summary>
  Private Sub ProcAsgnCaptn(ByRef xmlDoc As XmlDocument, ByVal DView As DataView)
    Try
      Dim StrEvPrfx As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
      Dim dvRow As DataRowView
      Dim Cnt As Integer
      Dim nodeLst As XmlNodeList
      Dim Node As XmlNode
      Dim SeleNodeText As String
      For Cnt = 0 To DView.Count - 1
        ' With module "ABC" (3 characters), Mid starts at position 5, so "ABC_OptnID" becomes
        ' "OptnID".
        SeleNodeText = "DETAIL/Table[PageCtlName='" & Mid(DView(Cnt)("Name"), StrEvPrfx.Length + 2) & "']/PageCtlName"
        Node = xmlDoc.SelectSingleNode(SeleNodeText)
        ' Names with no matching node, or with a node that has no PageCtlCaption sibling, are
        ' skipped.
        If IsNothing(Node) = False Then
          nodeLst = Node.ParentNode.SelectNodes("PageCtlCaption")
          If nodeLst.Count > 0 Then
            nodeLst.Item(0).InnerText = DView(Cnt)("Value")
          End If
        End If
      Next
    Catch Exp As Exception
      Throw
    End Try
  End Sub

  ''' <summary>
  ''' Sets every label caption from FnAsgnCaptn, passing the XML document, a default English text,
  ''' the control key and the resource text for module + "_" + key in language strlang.
  ''' </summary>
  Private Sub ProcAsgnValToCaptn(ByRef xmlDoc As XmlDocument)
    Try
      Dim [Module] As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
      ' A new control needs its own line here with the same key in both the second and third
      ' arguments.
      LTXTPGCaption.Text = FnAsgnCaptn(xmlDoc, "Business Operations Entity", "PGCaption", objTdll.FNReadResource([Module] & "_" & "PGCaption", strlang, "CAPTION"))
      LCHKMainHead.Text = FnAsgnCaptn(xmlDoc, "Main Head", "MainHead", objTdll.FNReadResource([Module] & "_" & "MainHead", strlang, "CAPTION"))
      LCHKWaiveAllowed_SAM_tBusnsSetlmntOptns.Text = FnAsgnCaptn(xmlDoc, "Waive Allowed", "WaiveAllowed_SAM_tBusnsSetlmntOptns", objTdll.FNReadResource([Module] & "_" & "WaiveAllowed_SAM_tBusnsSetlmntOptns", strlang, "CAPTION"))
      LCHKDefault_SAM_tBusnsSetlmntOptns.Text = FnAsgnCaptn(xmlDoc, "Default", "Default_SAM_tBusnsSetlmntOptns", objTdll.FNReadResource([Module] & "_" & "Default_SAM_tBusnsSetlmntOptns", strlang, "CAPTION"))
      LCHKHOApprvYN.Text = FnAsgnCaptn(xmlDoc, "HO Apprv Y/N", "HOApprvYN", objTdll.FNReadResource([Module] & "_" & "HOApprvYN", strlang, "CAPTION"))
      LCHKDefault.Text = FnAsgnCaptn(xmlDoc, "Default", "Default", objTdll.FNReadResource([Module] & "_" & "Default", strlang, "CAPTION"))
      LTXTIDHId.Text = FnAsgnCaptn(xmlDoc, "IDHId", "IDHId", objTdll.FNReadResource([Module] & "_" & "IDHId", strlang, "CAPTION"))
      LTXTVchType.Text = FnAsgnCaptn(xmlDoc, "VchType", "VchType", objTdll.FNReadResource([Module] & "_" & "VchType", strlang, "CAPTION"))
      LCHKOprtnType.Text = FnAsgnCaptn(xmlDoc, "Operation Type Name", "OprtnType", objTdll.FNReadResource([Module] & "_" & "OprtnType", strlang, "CAPTION"))
      LTXTOptnID.Text = FnAsgnCaptn(xmlDoc, "Option ID", "OptnID", objTdll.FNReadResource([Module] & "_" & "OptnID", strlang, "CAPTION"))
      LCHKWaiveAllowed.Text = FnAsgnCaptn(xmlDoc, "Waive Allowed", "WaiveAllowed", objTdll.FNReadResource([Module] & "_" & "WaiveAllowed", strlang, "CAPTION"))
      LTXTPrdID.Text = FnAsgnCaptn(xmlDoc, "Product Id", "PrdID", objTdll.FNReadResource([Module] & "_" & "PrdID", strlang, "CAPTION"))
      LTXTGLHeadId_SAM_tBusnsSetlmntOptns.Text = FnAsgnCaptn(xmlDoc, "GLHeadId", "GLHeadId_SAM_tBusnsSetlmntOptns", objTdll.FNReadResource([Module] & "_" & "GLHeadId_SAM_tBusnsSetlmntOptns", strlang, "CAPTION"))
      LTXTGLHeadIdCD_SAM_tBusnsSetlmntOptns.Text = FnAsgnCaptn(xmlDoc, "GLHeadIdCD", "GLHeadIdCD_SAM_tBusnsSetlmntOptns", objTdll.FNReadResource([Module] & "_" & "GLHeadIdCD_SAM_tBusnsSetlmntOptns", strlang, "CAPTION"))
      LTXTGLHeadGrp.Text = FnAsgnCaptn(xmlDoc, "GLHeadGrp", "GLHeadGrp", objTdll.FNReadResource([Module] & "_" & "GLHeadGrp", strlang, "CAPTION"))
      LTXTSetlmntId.Text = FnAsgnCaptn(xmlDoc, "SetlmntId", "SetlmntId", objTdll.FNReadResource([Module] & "_" & "SetlmntId", strlang, "CAPTION"))
      LTXTSetlmntName.Text = FnAsgnCaptn(xmlDoc, "SetlmntName", "SetlmntName", objTdll.FNReadResource([Module] & "_" & "SetlmntName", strlang, "CAPTION"))
      LTXTSNo.Text = FnAsgnCaptn(xmlDoc, "SNo", "SNo", objTdll.FNReadResource([Module] & "_" & "SNo", strlang, "CAPTION"))
      LTXTSeqNo.Text = FnAsgnCaptn(xmlDoc, "Sequence No.", "SeqNo", objTdll.FNReadResource([Module] & "_" & "SeqNo", strlang, "CAPTION"))
      LTXTOptnTypeId.Text = FnAsgnCaptn(xmlDoc, "Option Type Id", "OptnTypeId", objTdll.FNReadResource([Module] & "_" & "OptnTypeId", strlang, "CAPTION"))
      LTXTOptnType.Text = FnAsgnCaptn(xmlDoc, "Option Type Name", "OptnType", objTdll.FNReadResource([Module] & "_" & "OptnType", strlang, "CAPTION"))
      LTXTGLHeadId.Text = FnAsgnCaptn(xmlDoc, "GL Head Id", "GLHeadId", objTdll.FNReadResource([Module] & "_" & "GLHeadId", strlang, "CAPTION"))
      LTXTGLHeadName.Text = FnAsgnCaptn(xmlDoc, "GL Head Name", "GLHeadName", objTdll.FNReadResource([Module] & "_" & "GLHeadName", strlang, "CAPTION"))
      LCBOGLHeadIdCD.Text = FnAsgnCaptn(xmlDoc, "GL Head Id C/D", "GLHeadIdCD", objTdll.FNReadResource([Module] & "_" & "GLHeadIdCD", strlang, "CAPTION"))
      LTXTOprtnId.Text = FnAsgnCaptn(xmlDoc, "Operation ID", "OprtnId", objTdll.FNReadResource([Module] & "_" & "OprtnId", strlang, "CAPTION"))
      LTXTOprtnName.Text = FnAsgnCaptn(xmlDoc, "Operation Name", "OprtnName", objTdll.FNReadResource([Module] & "_" & "OprtnName", strlang, "CAPTION"))
      LTXTOprtnTypeID.Text = FnAsgnCaptn(xmlDoc, "Operation Type ID", "OprtnTypeID", objTdll.FNReadResource([Module] & "_" & "OprtnTypeID", strlang, "CAPTION"))
    Catch Exp As Exception
      Throw
    End Try
  End Sub

#End Region

#Region "Function to call Function from User Control"
  ''' <summary>
  ''' Handles the Get Draft ("G"), History ("H") and Get Unauthorised ("U") toolbar codes. Any other
  ''' code does nothing, and no value is assigned, so the result is always Nothing.
  ''' </summary>
  Private Function FnGHUToolBarAction(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False) As Object
    Try
      Dim AcrCd As String
      Dim [Module] As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
      Dim MnuParam As String
      Dim ScreenName As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
      MnuParam = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
      AcrCd = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
      ' Each branch writes an audit row unless called from the message page, then either redirects
      ' or runs the fetch in place, depending on whether the page is in view mode.
      If ToolTxt.Value.Trim = "G" Then
        ' The audit date is today's date formatted with Global_asax.DateFormat, labelled with the
        ' action name.
        If blnFrmShowMsg = False Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetDraft")
        If FnRtnColValue("evOprtnTag") = "V" Then 'Condition Added to go to list page after audit trail selection
          ' In view mode, the requested action is stored under the screen name plus "CALLED"
          ' before the add page is reloaded.
          Session.Add(ScreenName & "CALLED", "G")
          FnChangeColValues("evOprtnTag", "G", False)
          AsgnEntColintoStorage()
          AsgnDsfldsintoSession()
          If IsChildPage = True Then
            ' The redirect passes False, so the response is not ended and the code after it still
            ' runs; only MPT is URL-encoded, and CHILD=YES is added for child pages.
            Response.Redirect(StrAddPageName & "?ACR=" & AcrCd & "&MID=" & [Module] & "&SCR=" & ScreenName & "&MPT=" & System.Web.HttpUtility.UrlEncode(MnuParam) & "&CHILD=YES", False)
          Else
            Response.Redirect(StrAddPageName & "?ACR=" & AcrCd & "&MID=" & [Module] & "&SCR=" & ScreenName & "&MPT=" & System.Web.HttpUtility.UrlEncode(MnuParam), False)
          End If
        Else
          FnChangeColValues("evOprtnTag", "G", False)
          ' The tag is set before the draft is fetched, and storage is saved after it, so the
          ' saved state holds the fetched draft.
          ProcGetDraftAction()
          AsgnEntColintoStorage()
          AsgnDsfldsintoSession()
        End If
      ElseIf ToolTxt.Value.Trim = "H" Then
        If blnFrmShowMsg = False Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "History")
        If FnRtnColValue("evOprtnTag") = "V" Then 'Condition Added to go to list page after audit trail selection
          Session.Add(ScreenName & "CALLED", "H")
          FnChangeColValues("evOprtnTag", "H", False)
          AsgnEntColintoStorage()
          AsgnDsfldsintoSession()
          If IsChildPage = True Then
            Response.Redirect(StrAddPageName & "?ACR=" & AcrCd & "&MID=" & [Module] & "&SCR=" & ScreenName & "&MPT=" & System.Web.HttpUtility.UrlEncode(MnuParam) & "&CHILD=YES", False)
          Else
            Response.Redirect(StrAddPageName & "?ACR=" & AcrCd & "&MID=" & [Module] & "&SCR=" & ScreenName & "&MPT=" & System.Web.HttpUtility.UrlEncode(MnuParam), False)
          End If
        Else
          FnChangeColValues("evOprtnTag", "H", False)
          ' As with drafts, the history fetch runs between setting the tag and saving state.
          ProcGetHistoryAction()
          AsgnEntColintoStorage()
          AsgnDsfldsintoSession()
        End If
      ElseIf ToolTxt.Value.Trim = "U" Then
        If blnFrmShowMsg = False Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetUnauthorised")
        If FnRtnColValue("evOprtnTag") = "V" Then 'Condition Added to go to list page after audit trail selection
          Session.Add(ScreenName & "CALLED", "U")
          FnChangeColValues("evOprtnTag", "U", False)
          AsgnEntColintoStorage()
          AsgnDsfldsintoSession()
          If IsChildPage = True Then
            Response.Redirect(StrAddPageName & "?ACR=" & AcrCd & "&MID=" & [Module] & "&SCR=" & ScreenName & "&MPT=" & System.Web.HttpUtility.UrlEncode(MnuParam) & "&CHILD=YES", False)
          Else
            Response.Redirect(StrAddPageName & "?ACR=" & AcrCd & "&MID=" & [Module] & "&SCR=" & ScreenName & "&MPT=" & System.Web.HttpUtility.UrlEncode(MnuParam), False)
          End If
        Else
          FnChangeColValues("evOprtnTag", "U", False)
          ' The unauthorised fetch follows the same order of tag, fetch and save.
          ProcGetUnauthorised()
          AsgnEntColintoStorage()
          AsgnDsfldsintoSession()
        End If

      End If
    Catch Exp As Exception
      Throw
    End Try
  End Function
#End Region

#End Region

 End Class
End Namespace
