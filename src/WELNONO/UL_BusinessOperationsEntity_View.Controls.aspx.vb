' Partial page class that drives a business-operations entity view. It clears, enables and focuses
' the page's controls, resets the dsFlds DataSet to blank rows, and round-trips dsFlds as an XML
' message through objOMan for execute, print, UI events and page initialisation. FnShowNonKeyFlds
' switches the page between key mode (the TXTOprtnId box and its find button) and detail mode
' (every other input), then moves focus to match. Each round trip stamps evDateTime, serialises
' dsFlds, calls objOMan and parses the reply back into dsFlds, in that order. It then runs
' FnExecuteTask, which reads evTaskName, keeps it in ViewState("ScrTaskName"), emits client script
' and hands each task to the server-task hook.
Imports OM_SysAdmin

Imports DAL_SysAdmin
Namespace WELNONO
Partial Class UL_BusinessOperationsEntity_View
    Inherits System.Web.UI.Page
#Region "variable Declaration for OM and XML message and DS ."

#End Region

#Region "Controls"
#End Region

#Region "FnClearCtlValues"
    ''' <summary>
    ''' Blanks every detail control on the page: text labels and hidden fields are set to empty
    ''' strings, checkboxes are unticked through FnSetBlnValue, both grids are cleared with
    ''' ClearGrid and the combo loses its selection. The key box TXTOprtnId is not touched here;
    ''' FnClearKeyCtls clears it separately, so a caller can keep the key while wiping the details.
    ''' </summary>
    Function FnClearCtls()
        Try
            DVLBPrdID.Text = ""
            VLBPrdID.Text = ""
            VLBOprtnName.Text = ""
            DVLBOprtnTypeID.Text = ""
            VLBOprtnTypeID.Text = ""
            FnSetBlnValue(CHKOprtnType, False)
            GRDOperationDetails.ClearGrid()
            VLBOptnID.Text = ""
            HDNOptnID.Value = ""
            VLBGLHeadId.Text = ""
            VLBGLHeadName.Text = ""
            CBOGLHeadIdCD.ClearSelection()
            VLBSeqNo.Text = ""
            VLBOptnTypeId.Text = ""
            VLBOptnType.Text = ""
            FnSetBlnValue(CHKWaiveAllowed, False)
            FnSetBlnValue(CHKDefault, False)
            FnSetBlnValue(CHKMainHead, False)
            GRDSettlementDetails.ClearGrid()
            VLBSetlmntId.Text = ""
            VLBSetlmntName.Text = ""
            VLBSNo.Text = ""
            VLBGLHeadId_SAM_tBusnsSetlmntOptns.Text = ""
            VLBGLHeadIdCD_SAM_tBusnsSetlmntOptns.Text = ""
            VLBGLHeadGrp.Text = ""
            VLBIDHId.Text = ""
            VLBVchType.Text = ""
            FnSetBlnValue(CHKWaiveAllowed_SAM_tBusnsSetlmntOptns, False)
            FnSetBlnValue(CHKDefault_SAM_tBusnsSetlmntOptns, False)
            FnSetBlnValue(CHKHOApprvYN, False)
            HDNSetlmntID.Value = ""
            HDN_HDU_PK_ID.Value = ""
            HDN_URL.Value = ""
            HdnDynTlBrChange.Value = ""
            HDNDisableAll.Value = ""
        Catch
            ' A bare Throw rethrows the original exception with its stack trace, so the caller
            ' sees the failure exactly as it arose; every method in this class uses the same
            ' pattern.
            Throw
        End Try
    End Function
#End Region

#Region "FnClearParentFrmKeyCtls"
    ''' <summary>
    ''' The body is empty, so calling it leaves every control as it was.
    ''' </summary>
    Function FnClearParentFrmKeyCtls()
        Try
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "FnClearKeyCtls"
    ''' <summary>
    ''' Clears only the key box, the counterpart of FnClearCtls, which leaves the key untouched.
    ''' </summary>
    Function FnClearKeyCtls()
        Try
            TXTOprtnId.Text = ""
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "FnFocusToFirstCtl"
    ''' <summary>
    ''' Both branches behave the same. Focus is requested only when VLBPrdID is enabled, so after
    ''' FnEnableCtls(False) this method sets no focus at all.
    ''' </summary>
    Function FnFocusToFirstCtl()
        Try
            If IsChildPage = True Then
                If VLBPrdID.Enabled = True Then SetFocus("VLBPrdID")
            Else

                If VLBPrdID.Enabled = True Then SetFocus("VLBPrdID")
            End If
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "FnEnableParentFrmCtls"
    ''' <summary>
    ''' Hook for parent-form controls that FnShowNonKeyFlds calls. Its body is empty, so the value
    ''' passed has no effect on this page.
    ''' </summary>
    Function FnEnableParentFrmCtls(ByVal Enabled As Boolean)
        Try
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "FnEnableCtls"
    ''' <summary>
    ''' Puts every detail control and both grids into one state. For example, FnEnableCtls(False)
    ''' sets VLBPrdID.Enabled to False and btnAddToGRDOperationDetails.Disabled to True.
    ''' </summary>
    Function FnEnableCtls(ByVal Enabled As Boolean)
        Try
            VLBPrdID.Enabled = Enabled
            VLBOprtnName.Enabled = Enabled
            VLBOprtnTypeID.Enabled = Enabled
            CHKOprtnType.Enabled = Enabled
            GRDOperationDetails.Enabled = Enabled
            ' The add-to-grid buttons expose Disabled rather than Enabled, so the flag is inverted
            ' to keep them in step with their grids.
            btnAddToGRDOperationDetails.Disabled = Not Enabled
            VLBOptnID.Enabled = Enabled
            VLBGLHeadId.Enabled = Enabled
            VLBGLHeadName.Enabled = Enabled
            CBOGLHeadIdCD.Enabled = Enabled
            VLBSeqNo.Enabled = Enabled
            VLBOptnTypeId.Enabled = Enabled
            VLBOptnType.Enabled = Enabled
            CHKWaiveAllowed.Enabled = Enabled
            CHKDefault.Enabled = Enabled
            CHKMainHead.Enabled = Enabled
            GRDSettlementDetails.Enabled = Enabled
            btnAddToGRDSettlementDetails.Disabled = Not Enabled
            VLBSetlmntId.Enabled = Enabled
            VLBSetlmntName.Enabled = Enabled
            VLBSNo.Enabled = Enabled
            VLBGLHeadId_SAM_tBusnsSetlmntOptns.Enabled = Enabled
            VLBGLHeadIdCD_SAM_tBusnsSetlmntOptns.Enabled = Enabled
            VLBGLHeadGrp.Enabled = Enabled
            VLBIDHId.Enabled = Enabled
            VLBVchType.Enabled = Enabled
            CHKWaiveAllowed_SAM_tBusnsSetlmntOptns.Enabled = Enabled
            CHKDefault_SAM_tBusnsSetlmntOptns.Enabled = Enabled
            CHKHOApprvYN.Enabled = Enabled
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "FnEnableParentBtnFrmCtls"
    ''' <summary>
    ''' The body is empty, so calling it changes nothing.
    ''' </summary>
    Function FnEnableParentFrmBtnCtls(ByVal Enabled As Boolean)
        Try
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "FnEnableBtnCtls"
    ''' <summary>
    ''' The body is empty, so calling it changes nothing.
    ''' </summary>
    Function FnEnableBtnCtls(ByVal Enabled As Boolean)
        Try

        Catch
            Throw
        End Try
    End Function
#End Region

#Region "FnEnableParentFrmKeyCtls"
    Function FnEnableParentFrmKeyCtls(ByVal Enabled As Boolean)
        Try
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "FnEnableKeyCtls"
    ''' <summary>
    ''' FnShowNonKeyFlds always passes the opposite of the value it gives FnEnableCtls, so the key
    ''' box is editable only while the detail controls are locked.
    ''' </summary>
    Function FnEnableKeyCtls(ByVal Enabled As Boolean)
        Try
            TXTOprtnId.Enabled = Enabled

        Catch
            Throw
        End Try
    End Function
#End Region

#Region "FnEnableParentFrmSubKeyCtls"
    Function FnEnableParentFrmSubKeyCtls(ByVal Enabled As Boolean)
        Try
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "FnEnableSubKeyCtls"
    ''' <summary>
    ''' Enables or disables the find button next to the key box, which follows the key box's state.
    ''' </summary>
    Function FnEnableSubKeyCtls(ByVal Enabled As Boolean)
        Try
            TTFTXTOprtnId.Disabled = Not Enabled

            ' The class attribute is removed and then added again, so the button's styling follows
            ' its state: "find" when enabled and "finddisabled" when disabled.
            TTFTXTOprtnId.Attributes.Remove("Class")
            If Enabled = True Then
                TTFTXTOprtnId.Attributes.Add("Class", "find")
            Else
                TTFTXTOprtnId.Attributes.Add("Class", "finddisabled")
            End If
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "FnEnableParentFrmSubCtls"
    ''' <summary>
    ''' The body is empty, so calling it changes nothing.
    ''' </summary>
    Function FnEnableParentFrmSubCtls(ByVal Enabled As Boolean)
        Try
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "FnEnableSubCtls"
    ''' <summary>
    ''' FnShowNonKeyFlds calls this with the detail-mode flag, but the body is empty, so no controls
    ''' change.
    ''' </summary>
    Function FnEnableSubCtls(ByVal Enabled As Boolean)
        Try
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Get or Set Control Value to Xml Hidden Field"
    ''''''''''''''''''The coding in this function is to be done by the developer'''''''''''
    ''    CtlName - Control Name from the dataset whose value is to be obtained.
    ''    Tablename - Table name in the dataset
    ''    SetXml - If True, get the ctl value from dataset and set it to ctl.
    '''''''''''''''''''

    Function FnGetOrSetAddDet(ByVal CtlName As String, ByVal TableName As String, ByVal SetXml As Boolean)
        ' Only the SetXml = True case does anything: it copies the column named CtlName from row 0
        ' of TableName into Hdnxml. Row 0 must exist, which FnClearDataset guarantees; with SetXml
        ' = False the method leaves Hdnxml as it is.
        Try
            If SetXml = True Then
                Hdnxml.Value = dsFlds.Tables(TableName).Rows(0)(CtlName)
            End If
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Clear Dataset Fields"
    ''' <summary>
    ''' Resets dsFlds to a blank state. For each table it adds a row when the table is empty, so
    ''' that later code can index Rows(0) without checking. It then blanks that first row. Only row
    ''' 0 is reset; any further rows keep their values.
    ''' </summary>
    Function FnClearDataset()
        Try
            ' These DataRow variables are used only to hold a new row before it is added; the
            ' blanking is done through Rows(0).
            Dim DRSAM_BusinessOpertnEntity, DRCONTROL, DRSAM_tBusnsOprtnDetls, DRSAM_tBusnsSetlmntOptns, DRCONTROLSTRU, DROMtask As DataRow

            ' The test is Count <= 0, so an empty table gets exactly one row. A table that already
            ' has rows gets none added.
            If dsFlds.Tables("SAM_tBusnsOprtnMst").Rows.Count <= 0 Then
                DRSAM_BusinessOpertnEntity = dsFlds.Tables("SAM_tBusnsOprtnMst").NewRow()
                dsFlds.Tables("SAM_tBusnsOprtnMst").Rows.Add(DRSAM_BusinessOpertnEntity)
            End If
            With dsFlds.Tables("SAM_tBusnsOprtnMst").Rows(0)
                .Item("OprtnId") = ""
                .Item("DPrdID") = ""
                .Item("PrdID") = ""
                .Item("OprtnName") = ""
                .Item("DOprtnTypeID") = ""
                .Item("OprtnTypeID") = ""
                .Item("OprtnType") = ""
            End With ''With dsFlds.Tables("SAM_tBusnsOprtnMst").Rows(0)

            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                DRCONTROL = dsFlds.Tables("TBLCONTROL").NewRow()
                dsFlds.Tables("TBLCONTROL").Rows.Add(DRCONTROL)
            End If
            With dsFlds.Tables("TBLCONTROL").Rows(0)
                .Item("OperationDetails_GrdXml") = ""
                .Item("OperationDetails_TotXml") = ""
                .Item("OperationDetails_DelRows") = ""
                ' The grid record counts are reset to the number 0 rather than an empty string,
                ' unlike the other fields.
                .Item("OperationDetails_GridRecCnt") = 0
                .Item("OptnID") = ""
                .Item("SettlementDetails_GrdXml") = ""
                .Item("SettlementDetails_TotXml") = ""
                .Item("SettlementDetails_DelRows") = ""
                .Item("SettlementDetails_GridRecCnt") = 0
                .Item("SetlmntID") = ""
                .Item("BrId") = ""
            End With ''With dsFlds.Tables("TBLCONTROL").Rows(0)

            If dsFlds.Tables("SAM_tBusnsOprtnDetls").Rows.Count <= 0 Then
                DRSAM_tBusnsOprtnDetls = dsFlds.Tables("SAM_tBusnsOprtnDetls").NewRow()
                dsFlds.Tables("SAM_tBusnsOprtnDetls").Rows.Add(DRSAM_tBusnsOprtnDetls)
            End If
            With dsFlds.Tables("SAM_tBusnsOprtnDetls").Rows(0)
                .Item("OptnID") = ""
                .Item("GLHeadId") = ""
                .Item("GLHeadName") = ""
                .Item("GLHeadIdCD") = ""
                .Item("SeqNo") = ""
                .Item("OptnTypeId") = ""
                .Item("OptnType") = ""
                .Item("WaiveAllowed") = ""
                .Item("Default") = ""
                .Item("MainHead") = ""
            End With ''With dsFlds.Tables("SAM_tBusnsOprtnDetls").Rows(0)

            If dsFlds.Tables("SAM_tBusnsSetlmntOptns").Rows.Count <= 0 Then
                DRSAM_tBusnsSetlmntOptns = dsFlds.Tables("SAM_tBusnsSetlmntOptns").NewRow()
                dsFlds.Tables("SAM_tBusnsSetlmntOptns").Rows.Add(DRSAM_tBusnsSetlmntOptns)
            End If
            With dsFlds.Tables("SAM_tBusnsSetlmntOptns").Rows(0)
                .Item("SetlmntId") = ""
                .Item("SetlmntName") = ""
                .Item("SNo") = ""
                .Item("GLHeadId_SAM_tBusnsSetlmntOptns") = ""
                .Item("GLHeadIdCD_SAM_tBusnsSetlmntOptns") = ""
                .Item("GLHeadGrp") = ""
                .Item("IDHId") = ""
                .Item("VchType") = ""
                .Item("WaiveAllowed_SAM_tBusnsSetlmntOptns") = ""
                .Item("Default_SAM_tBusnsSetlmntOptns") = ""
                .Item("HOApprvYN") = ""
            End With ''With dsFlds.Tables("SAM_tBusnsSetlmntOptns").Rows(0)

            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                DRCONTROLSTRU = dsFlds.Tables("TBLCONTROLDEF").NewRow()
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(DRCONTROLSTRU)
            End If
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                .Item("HDU_PK_ID") = ""
                .Item("URL") = ""
                .Item("DynTlBrChange") = ""
                .Item("DisableAll") = ""
            End With ''With dsFlds.Tables("TBLCONTROLDEF").Rows(0)

            ' TBLOMTASK only gets a row ensured here; ProcClearOMTaskDS resets its contents.
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                DROMtask = dsFlds.Tables("TBLOMTASK").NewRow()
                dsFlds.Tables("TBLOMTASK").Rows.Add(DROMtask)
            End If
            ProcClearOMTaskDS(dsFlds)
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Clear Non Key Controls"
    ''' <summary>
    ''' Switches the page between key mode and detail mode. Trace for ShwNonKeyflds = True on a page
    ''' that is not a child page: the parent hooks get True for details and False for keys. The
    ''' detail controls are enabled, TXTOprtnId is disabled and the find button gets the class
    ''' "finddisabled", then focus goes to VLBPrdID. With False every flag flips and focus goes to
    ''' TXTOprtnId.
    ''' </summary>
    Function FnShowNonKeyFlds(ByVal ShwNonKeyflds As Boolean, Optional ByVal IsSetFocus As Boolean = True)
        Try
            ' On a child page the parent-form hooks always receive False, whatever mode is
            ' requested, so the parent stays locked.
            If IsChildPage = True Then
                FnEnableParentFrmCtls(False)
                FnEnableParentFrmSubCtls(False)
                FnEnableParentFrmKeyCtls(False)
                FnEnableParentFrmSubKeyCtls(False)
            Else
                FnEnableParentFrmCtls(ShwNonKeyflds)
                FnEnableParentFrmSubCtls(ShwNonKeyflds)
                FnEnableParentFrmKeyCtls(Not ShwNonKeyflds)
                FnEnableParentFrmSubKeyCtls(Not ShwNonKeyflds)
            End If
            FnEnableCtls(ShwNonKeyflds)
            FnEnableSubCtls(ShwNonKeyflds)
            FnEnableKeyCtls(Not ShwNonKeyflds)
            FnEnableSubKeyCtls(Not ShwNonKeyflds)
            ' Callers pass IsSetFocus = False to change modes without moving the cursor.
            If IsSetFocus = True Then
                If ShwNonKeyflds = True Then
                    FnFocusToFirstCtl()
                Else
                    FnFocusToFirstKCtl()
                End If
            End If
        Catch
            Throw
        End Try
    End Function

#End Region

#Region " Function FnFocusToFirstKCtl"
    'added for focus to first key ctl
    'This will run from FnShowNonKeyFlds only
    Function FnFocusToFirstKCtl()
        ' Both branches do the same thing: focus TXTOprtnId only when it is enabled, which in key
        ' mode FnEnableKeyCtls has already done.
        Try
            If IsChildPage = True Then
                If TXTOprtnId.Enabled = True Then SetFocus("TXTOprtnId")
            Else
                If TXTOprtnId.Enabled = True Then SetFocus("TXTOprtnId")
            End If
        Catch
            Throw
        End Try
    End Function

#End Region

#Region "FnExecuteValues"
    ''''''' This function is called when Execute the Click
    Function FnExecuteValues()
        ' Execute round trip. FnAssignToDataset runs first, so dsFlds holds the current screen
        ' values before it is serialised for FnSetToDB together with blnAllowOverride. The reply's
        ' second element is parsed back into dsFlds and its first element becomes this method's
        ' result. FnExecuteTask then acts on any evTaskName that the reply set.
        Try
            FnAssignToDataset()
            ' The timestamp is the date in Global_asax.DateFormat, two spaces, then the time of
            ' day. At 14:05:09.5 the time part reads "14:05:09.5000000", because a TimeSpan with a
            ' fractional second prints seven decimal places.
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString())
            Dim strReturns() As String
            ''''''The coding in this function is to be done by the developer'''''''''''
            'To Call the Occurs of GRID
            ''''''''''Modified for the message read from the DB
            strReturns = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strReturns(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            ' Assigning to the function name only sets the return value; execution continues, so
            ' FnExecuteTask still runs before the method returns.
            FnExecuteValues = strReturns(0)
            '''''' Execute Task will handle all the Navigations
            FnExecuteTask()
            '''''''''''''''''''''''''''''''''''''''''''''
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "FnPrintValues"
    ''' <summary>
    ''' Uses the same sequence as FnExecuteValues, including the FnSetToDB call, and returns the
    ''' first element of the reply.
    ''' </summary>
    Function FnPrintValues()
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString())
            Dim strReturns() As String

            ''''''The coding in this function is to be done by the developer'''''''''''
            ''''''''''Modified for the message read from the DB
            strReturns = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strReturns(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnPrintValues = strReturns(0)
            '''''' Execute Task will handle all the Navigations
            FnExecuteTask()
            '''''''''''''''''''''''''''''''''''''''''''''
        Catch
            Throw
        End Try
    End Function
#End Region

#Region " FnUIEventRtnFuncs "
    ''' <summary>
    ''' Same round trip as FnExecuteValues, but it sends the control and event names to
    ''' FnCallFrmUIEvent, so the object manager can react to that one UI event.
    ''' </summary>
    Function FnUIEventRtnFuncs(ByVal CtlName As String, ByVal EventName As String) As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString())
            Dim strReturns() As String
            ''''''The coding in this function is to be done by the developer'''''''''''
            strReturns = objOMan.FnCallFrmUIEvent(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), CtlName, EventName)
            objXmlMsg.FuncGetXMLString(strReturns(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnUIEventRtnFuncs = strReturns(0)
            FnExecuteTask()
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "FnPageInitFuncs"
    ''' <summary>
    ''' Unlike the other round trips, this does not call FnAssignToDataset, so dsFlds is sent to
    ''' FnInitPage as it stands, for example straight after FnClearDataset.
    ''' </summary>
    Function FnPageInitFuncs() As String
        Try
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString())
            Dim strReturns() As String
            ''''''The coding in this function is to be done by the developer'''''''''''
            strReturns = objOMan.FnInitPage(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg))
            objXmlMsg.FuncGetXMLString(strReturns(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnPageInitFuncs = strReturns(0)
            FnExecuteTask()
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Split Task and execute Task"
    ''' <summary>
    ''' Splits a "|"-separated task list. When FnName is given, it builds one JavaScript call per
    ''' task: "A|B" with "FnExecuteTasks" yields "FnExecuteTasks('A');FnExecuteTasks('B');". When
    ''' FnName is empty it passes each task to FnExeCuteServerTasks and returns Nothing.
    ''' </summary>
    Private Function FnSplitTaskGrp(ByVal Value As String, ByVal FnName As String) As String
        Try
            Dim Tasks() As String = Split(Value, "|")
            ' Split always returns at least one element, so TotalTask is the last valid index,
            ' never below 0.
            Dim TotalTask As Integer = Tasks.Length - 1
            Dim j As Integer
            For j = 0 To TotalTask
                If FnName <> "" Then
                    ' The result starts as Nothing, which & treats as an empty string, so the
                    ' first call needs no initialisation.
                    FnSplitTaskGrp = FnSplitTaskGrp & FnName & "('" & Tasks(j) & "');"
                Else
                    FnExeCuteServerTasks(Tasks(j))
                End If
            Next
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Reads evTaskName from the reply and stores it in ViewState("ScrTaskName") so it survives the
    ''' postback. When it is non-empty, the client script is registered first and the server tasks
    ''' run afterwards, followed by AsgnEntColintoStorage.
    ''' </summary>
    Function FnExecuteTask(Optional ByVal IsFromPB As Boolean = False) As String
        Try
            Dim strScript As String
            ViewState("ScrTaskName") = FnRtnColValue("evTaskName")
            ' If the stored value is Nothing, VB's string comparison treats it as equal to "", so
            ' an absent task name also skips the whole block.
            If ViewState("ScrTaskName") <> "" Then
                '''' Parse the Task begin here
                strScript = "<SCRIPT language='javascript'>" & FnSplitTaskGrp(ViewState("ScrTaskName"), "FnExecuteTasks") & "</SCRIPT>"
                ' Calls from the page-bound path use a separate script key, so they do not collide
                ' with an "ExecuteTask" script registered in the same request; ASP.NET ignores a
                ' second registration under the same key.
                If IsFromPB = False Then
                    RegisterStartupScript("ExecuteTask", strScript)
                Else
                    RegisterStartupScript("DefaultExecuteTask", strScript)
                End If
                '''' First Execute Server Tasks Commanded by User
                FnSplitTaskGrp(ViewState("ScrTaskName"), "")
                ''''Assign Data To Entity Variable
                AsgnEntColintoStorage()
            End If
        Catch
            Throw
        End Try
    End Function
#End Region

#Region " Page XML String for Caption "
    ''' <summary>
    ''' Returns a fixed XML list with one Table element per control, pairing a PageCtlName with the
    ''' caption to show for it. The PGCaption entry carries the page title. Entries are matched by
    ''' exact name, so SetlmntID and SetlmntId are two separate entries.
    ''' </summary>
    Function FnXMLforCaption() As String
        Try
            Return "<DETAIL>" & _
                    "  <Table>" & _
                    "    <PageCtlName>BrId</PageCtlName>" & _
                    "    <PageCtlCaption>BrId</PageCtlCaption>" & _
                    "  </Table>" & _
                    "  <Table>" & _
                    "    <PageCtlName>Default</PageCtlName>" & _
                    "    <PageCtlCaption>Default</PageCtlCaption>" & _
                    "  </Table>" & _
                    "  <Table>" & _
                    "    <PageCtlName>Default_SAM_tBusnsSetlmntOptns</PageCtlName>" & _
                    "    <PageCtlCaption>Default</PageCtlCaption>" & _
                    "  </Table>" & _
                    "  <Table>" & _
                    "    <PageCtlName>GLHeadGrp</PageCtlName>" & _
                    "    <PageCtlCaption>GLHeadGrp</PageCtlCaption>" & _
                    "  </Table>" & _
                    "  <Table>" & _
                    "    <PageCtlName>GLHeadId</PageCtlName>" & _
                    "    <PageCtlCaption>GL Head Id</PageCtlCaption>" & _
                    "  </Table>" & _
                    "  <Table>" & _
                    "    <PageCtlName>GLHeadId_SAM_tBusnsSetlmntOptns</PageCtlName>" & _
                    "    <PageCtlCaption>GLHeadId</PageCtlCaption>" & _
                    "  </Table>" & _
                    "  <Table>" & _
                    "    <PageCtlName>GLHeadIdCD</PageCtlName>" & _
                    "    <PageCtlCaption>GL Head Id C/D</PageCtlCaption>" & _
                    "  </Table>" & _
                    "  <Table>" & _
                    "    <PageCtlName>GLHeadIdCD_SAM_tBusnsSetlmntOptns</PageCtlName>" & _
                    "    <PageCtlCaption>GLHeadIdCD</PageCtlCaption>" & _
                    "  </Table>" & _
                    "  <Table>" & _
                    "    <PageCtlName>GLHeadName</PageCtlName>" & _
                    "    <PageCtlCaption>GL Head Name</PageCtlCaption>" & _
                    "  </Table>" & _
                    "  <Table>" & _
                    "    <PageCtlName>HOApprvYN</PageCtlName>" & _
                    "    <PageCtlCaption>HO Apprv Y/N</PageCtlCaption>" & _
                    "  </Table>" & _
                    "  <Table>" & _
                    "    <PageCtlName>IDHId</PageCtlName>" & _
                    "    <PageCtlCaption>IDHId</PageCtlCaption>" & _
                    "  </Table>" & _
                    "  <Table>" & _
                    "    <PageCtlName>MainHead</PageCtlName>" & _
                    "    <PageCtlCaption>Main Head</PageCtlCaption>" & _
                    "  </Table>" & _
                    "  <Table>" & _
                    "    <PageCtlName>OperationDetails</PageCtlName>" & _
                    "    <PageCtlCaption>OperationDetails</PageCtlCaption>" & _
                    "  </Table>" & _
                    "  <Table>" & _
                    "    <PageCtlName>OprtnId</PageCtlName>" & _
                    "    <PageCtlCaption>Operation ID</PageCtlCaption>" & _
                    "  </Table>" & _
                    "  <Table>" & _
                    "    <PageCtlName>OprtnName</PageCtlName>" & _
                    "    <PageCtlCaption>Operation Name</PageCtlCaption>" & _
                    "  </Table>" & _
                    "  <Table>" & _
                    "    <PageCtlName>OprtnType</PageCtlName>" & _
                    "    <PageCtlCaption>Operation Type Name</PageCtlCaption>" & _
                    "  </Table>" & _
                    "  <Table>" & _
                    "    <PageCtlName>OprtnTypeID</PageCtlName>" & _
                    "    <PageCtlCaption>Operation Type ID</PageCtlCaption>" & _
                    "  </Table>" & _
                    "  <Table>" & _
                    "    <PageCtlName>OptnID</PageCtlName>" & _
                    "    <PageCtlCaption>Option ID</PageCtlCaption>" & _
                    "  </Table>" & _
                    "  <Table>" & _
                    "    <PageCtlName>OptnID</PageCtlName>" & _
                    "    <PageCtlCaption>OptnID</PageCtlCaption>" & _
                    "  </Table>" & _
                    "  <Table>" & _
                    "    <PageCtlName>OptnType</PageCtlName>" & _
                    "    <PageCtlCaption>Option Type Name</PageCtlCaption>" & _
                    "  </Table>" & _
                    "  <Table>" & _
                    "    <PageCtlName>OptnTypeId</PageCtlName>" & _
                    "    <PageCtlCaption>Option Type Id</PageCtlCaption>" & _
                    "  </Table>" & _
                    "  <Table>" & _
                    "    <PageCtlName>PGCaption</PageCtlName>" & _
                    "    <PageCtlCaption>Business Operations Entity</PageCtlCaption>" & _
                    "  </Table>" & _
                    "  <Table>" & _
                    "    <PageCtlName>PrdID</PageCtlName>" & _
                    "    <PageCtlCaption>Product Id</PageCtlCaption>" & _
                    "  </Table>" & _
                    "  <Table>" & _
                    "    <PageCtlName>SeqNo</PageCtlName>" & _
                    "    <PageCtlCaption>Sequence No.</PageCtlCaption>" & _
                    "  </Table>" & _
                    "  <Table>" & _
                    "    <PageCtlName>SetlmntID</PageCtlName>" & _
                    "    <PageCtlCaption />" & _
                    "  </Table>" & _
                    "  <Table>" & _
                    "    <PageCtlName>SetlmntId</PageCtlName>" & _
                    "    <PageCtlCaption>SetlmntId</PageCtlCaption>" & _
                    "  </Table>" & _
                    "  <Table>" & _
                    "    <PageCtlName>SetlmntName</PageCtlName>" & _
                    "    <PageCtlCaption>SetlmntName</PageCtlCaption>" & _
                    "  </Table>" & _
                    "  <Table>" & _
                    "    <PageCtlName>SettlementDetails</PageCtlName>" & _
                    "    <PageCtlCaption>SettlementDetails</PageCtlCaption>" & _
                    "  </Table>" & _
                    "  <Table>" & _
                    "    <PageCtlName>SNo</PageCtlName>" & _
                    "    <PageCtlCaption>SNo</PageCtlCaption>" & _
                    "  </Table>" & _
                    "  <Table>" & _
                    "    <PageCtlName>VchType</PageCtlName>" & _
                    "    <PageCtlCaption>VchType</PageCtlCaption>" & _
                    "  </Table>" & _
                    "  <Table>" & _
                    "    <PageCtlName>WaiveAllowed</PageCtlName>" & _
                    "    <PageCtlCaption>Waive Allowed</PageCtlCaption>" & _
                    "  </Table>" & _
                    "  <Table>" & _
                    "    <PageCtlName>WaiveAllowed_SAM_tBusnsSetlmntOptns</PageCtlName>" & _
                    "    <PageCtlCaption>Waive Allowed</PageCtlCaption>" & _
                    "  </Table>" & _
                    "</DETAIL>"

        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Execute Server Tasks"

    ''' <summary>
    ''' Receives each task name that FnSplitTaskGrp passes on when it is called with an empty
    ''' FnName. The body is empty, so no task triggers any server-side action on this page.
    ''' </summary>
    Private Function FnExeCuteServerTasks(ByVal TaskName As String)
    End Function
#End Region

End Class
End Namespace
