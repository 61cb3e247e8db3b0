' Moves a sequence definition (purpose, location, start, current, step, maximum, prefix, suffix,
' year, month and digit count) between the page's controls and the single-row tables of the shared
' dataset dsFlds. It also controls which fields can be edited, cleared or focused.
' FnAssignToDataset copies controls into dsFlds and FnRetriveFromDs copies dsFlds back into the
' controls. The round-trip methods send the whole dataset as XML to objOMan and load the reply
' into dsFlds. They then call FnExecuteTask, which runs each task named in the evTaskName column
' on the client and on the server.
Imports System.Collections.ObjectModel
Imports System.Web.UI.WebControls
Imports WELNONOFRW.FRW
Imports TTDataAccess.FRW.TTConnection
Namespace WELNONO
Partial Public Class UL_SAMSequenceCreator_Add
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Copies the control values into row 0 of each table, first adding an empty row to any table
    ''' that has none, so the indexed Rows(0) access never fails on a fresh dataset. Only the first
    ''' row of each table is ever written, and later rows are left alone. Numeric boxes supply
    ''' NumericValue while text boxes supply their Text.
    ''' </summary>
    Public Function FnAssignToDataset()
        Dim DRNSAMtSeqInitial As DataRow
        Dim DRNTBLCONTROL As DataRow
        Dim DRNTBLCONTROLDEF As DataRow
        Dim DRNTBLOMTASK As DataRow
        Dim DR_SAMtSeqInitial As DataRow
        Dim DR_TBLCONTROL As DataRow
        Dim DR_TBLCONTROLDEF As DataRow
        Try
            If dsFlds.Tables("SAM_tSeqInitial").Rows.Count <= 0 Then
                DRNSAMtSeqInitial = dsFlds.Tables("SAM_tSeqInitial").NewRow
                dsFlds.Tables("SAM_tSeqInitial").Rows.Add(DRNSAMtSeqInitial)
            End If
            DR_SAMtSeqInitial = dsFlds.Tables("SAM_tSeqInitial").Rows(0)
            DR_SAMtSeqInitial("DPurpose") = DTXTPurpose.Text.ToString
            DR_SAMtSeqInitial("Purpose") = TXTPurpose.Text.ToString
            DR_SAMtSeqInitial("Location") = TXTLocation.Text.ToString
            DR_SAMtSeqInitial("InitialVal") = TTNInitialVal.NumericValue
            DR_SAMtSeqInitial("CurrentVal") = TTNCurrentVal.NumericValue
            DR_SAMtSeqInitial("Prefix") = TXTPrefix.Text.ToString
            DR_SAMtSeqInitial("Sufix") = TXTSufix.Text.ToString
            DR_SAMtSeqInitial("IncBy") = TTNIncBy.NumericValue
            DR_SAMtSeqInitial("Maximum") = TTNMaximum.NumericValue
            DR_SAMtSeqInitial("PresentYear") = TXTPresentYear.Text.ToString
            DR_SAMtSeqInitial("PresentMonth") = TXTPresentMonth.Text.ToString
            DR_SAMtSeqInitial("FormatDigit") = TTNFormatDigit.NumericValue
            DR_SAMtSeqInitial = Nothing

            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                DRNTBLCONTROL = dsFlds.Tables("TBLCONTROL").NewRow
                dsFlds.Tables("TBLCONTROL").Rows.Add(DRNTBLCONTROL)
            End If
            DR_TBLCONTROL = dsFlds.Tables("TBLCONTROL").Rows(0)
            DR_TBLCONTROL("OprBrID") = HDNOprBrID.Value.ToString
            ' The grid's serialized rows, totals, deleted rows and record count are stored as
            ' columns, so the grid's contents travel inside the same dataset as the form fields.
            DR_TBLCONTROL("GRDItems_GrdXml") = GRDGRDItems.GetGridXml
            DR_TBLCONTROL("GRDItems_TotXml") = GRDGRDItems.GetTotXml
            DR_TBLCONTROL("GRDItems_DelRows") = GRDGRDItems.GetDelRows
            DR_TBLCONTROL("GRDItems_GridRecCnt") = GRDGRDItems.GetRecCnt
            DR_TBLCONTROL = Nothing

            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                DRNTBLCONTROLDEF = dsFlds.Tables("TBLCONTROLDEF").NewRow
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(DRNTBLCONTROLDEF)
            End If
            DR_TBLCONTROLDEF = dsFlds.Tables("TBLCONTROLDEF").Rows(0)
            DR_TBLCONTROLDEF("HDU_PK_ID") = HDN_HDU_PK_ID.Value.ToString
            DR_TBLCONTROLDEF("URL") = HDN_URL.Value.ToString
            DR_TBLCONTROLDEF("DynTlBrChange") = HdnDynTlBrChange.Value.ToString
            DR_TBLCONTROLDEF("DisableAll") = HDNDisableAll.Value.ToString
            DR_TBLCONTROLDEF = Nothing

            ' TBLOMTASK gets a guaranteed row before ProcClearOMTaskDS receives the dataset, so
            ' that call always has a row 0 to work on.
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                DRNTBLOMTASK = dsFlds.Tables("TBLOMTASK").NewRow
                dsFlds.Tables("TBLOMTASK").Rows.Add(DRNTBLOMTASK)
            End If
            ProcClearOMTaskDS(dsFlds)
        Catch
            ' A bare Throw rethrows the caught exception with its original stack, so callers see
            ' the real failure point; every method here uses the same pattern.
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Reverses FnAssignToDataset: it fills the controls from row 0 of each table and adds an empty
    ''' row to any table that is missing one. Each value goes through FnChkDBNull with the column's
    ''' type name, either "String", "Double" or "Int32", before conversion with CStr or CInt.
    ''' </summary>
    Public Function FnRetriveFromDs()
        Dim DRNSAMtSeqInitial As DataRow
        Dim DRNTBLCONTROL As DataRow
        Dim DRNTBLCONTROLDEF As DataRow
        Dim DRNTBLOMTASK As DataRow
        Dim DR_SAMtSeqInitial As DataRow
        Dim DR_TBLCONTROL As DataRow
        Dim DR_TBLCONTROLDEF As DataRow
        Try
            ' The record status, modification status, modifier and modification date labels are
            ' filled first, from the values FnRtnColValue returns for the matching ev columns.
            sbRecStatus.InnerText = FnRtnColValue("evRecStatus")
            sbRecModifiedStatus.InnerText = FnRtnColValue("evRecModifiedStatus")
            sbModifiedBy.InnerText = FnRtnColValue("evModifiedBy")
            sbModifiedDate.InnerText = FnRtnColValue("evModifiedDate")
            If dsFlds.Tables("SAM_tSeqInitial").Rows.Count <= 0 Then
                DRNSAMtSeqInitial = dsFlds.Tables("SAM_tSeqInitial").NewRow
                dsFlds.Tables("SAM_tSeqInitial").Rows.Add(DRNSAMtSeqInitial)
            End If
            DR_SAMtSeqInitial = dsFlds.Tables("SAM_tSeqInitial").Rows(0)
            DTXTPurpose.Text = CStr(FnChkDBNull(DR_SAMtSeqInitial("DPurpose"), "String"))
            TXTPurpose.Text = CStr(FnChkDBNull(DR_SAMtSeqInitial("Purpose"), "String"))
            TXTLocation.Text = CStr(FnChkDBNull(DR_SAMtSeqInitial("Location"), "String"))
            ' Numeric columns are read as "Double" and turned into strings, so a stored 5 reaches
            ' the numeric box as the text "5".
            TTNInitialVal.Text = CStr(FnChkDBNull(DR_SAMtSeqInitial("InitialVal"), "Double"))
            TTNCurrentVal.Text = CStr(FnChkDBNull(DR_SAMtSeqInitial("CurrentVal"), "Double"))
            TXTPrefix.Text = CStr(FnChkDBNull(DR_SAMtSeqInitial("Prefix"), "String"))
            TXTSufix.Text = CStr(FnChkDBNull(DR_SAMtSeqInitial("Sufix"), "String"))
            TTNIncBy.Text = CStr(FnChkDBNull(DR_SAMtSeqInitial("IncBy"), "Double"))
            TTNMaximum.Text = CStr(FnChkDBNull(DR_SAMtSeqInitial("Maximum"), "Double"))
            TXTPresentYear.Text = CStr(FnChkDBNull(DR_SAMtSeqInitial("PresentYear"), "String"))
            TXTPresentMonth.Text = CStr(FnChkDBNull(DR_SAMtSeqInitial("PresentMonth"), "String"))
            TTNFormatDigit.Text = CStr(FnChkDBNull(DR_SAMtSeqInitial("FormatDigit"), "Double"))
            DR_SAMtSeqInitial = Nothing

            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                DRNTBLCONTROL = dsFlds.Tables("TBLCONTROL").NewRow
                dsFlds.Tables("TBLCONTROL").Rows.Add(DRNTBLCONTROL)
            End If
            DR_TBLCONTROL = dsFlds.Tables("TBLCONTROL").Rows(0)
            HDNOprBrID.Value = CStr(FnChkDBNull(DR_TBLCONTROL("OprBrID"), "String"))
            ' Writing the stored XML back through the grid's properties restores the grid rows,
            ' totals, deleted rows and record count that FnAssignToDataset captured.
            GRDGRDItems.GetGridXml = CStr(FnChkDBNull(DR_TBLCONTROL("GRDItems_GrdXml"), "String"))
            GRDGRDItems.GetTotXml = CStr(FnChkDBNull(DR_TBLCONTROL("GRDItems_TotXml"), "String"))
            GRDGRDItems.GetDelRows = CStr(FnChkDBNull(DR_TBLCONTROL("GRDItems_DelRows"), "String"))
            GRDGRDItems.GetRecCnt = CInt(FnChkDBNull(DR_TBLCONTROL("GRDItems_GridRecCnt"), "Int32"))
            DR_TBLCONTROL = Nothing

            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                DRNTBLCONTROLDEF = dsFlds.Tables("TBLCONTROLDEF").NewRow
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(DRNTBLCONTROLDEF)
            End If
            DR_TBLCONTROLDEF = dsFlds.Tables("TBLCONTROLDEF").Rows(0)
            HDN_HDU_PK_ID.Value = CStr(FnChkDBNull(DR_TBLCONTROLDEF("HDU_PK_ID"), "String"))
            HDN_URL.Value = CStr(FnChkDBNull(DR_TBLCONTROLDEF("URL"), "String"))
            HdnDynTlBrChange.Value = CStr(FnChkDBNull(DR_TBLCONTROLDEF("DynTlBrChange"), "String"))
            HDNDisableAll.Value = CStr(FnChkDBNull(DR_TBLCONTROLDEF("DisableAll"), "String"))
            DR_TBLCONTROLDEF = Nothing

            ' The task table gets a row before FnGetOMTaskGroup reads the dataset, matching the
            ' write path.
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                DRNTBLOMTASK = dsFlds.Tables("TBLOMTASK").NewRow
                dsFlds.Tables("TBLOMTASK").Rows.Add(DRNTBLOMTASK)
            End If
            FnGetOMTaskGroup(dsFlds)
        Catch
            Throw
        End Try
    End Function

    Public Function FnClearParentFrmCtls()
        Try
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Blanks the non-key controls and empties the grid. The key fields DTXTPurpose and TXTPurpose
    ''' are left untouched because FnClearKeyCtls handles them, so a caller can clear the details
    ''' while keeping the key.
    ''' </summary>
    Public Function FnClearCtls()
        Try
            GRDGRDItems.ClearGrid()
            TXTLocation.Text = ""
            TTNInitialVal.Text = ""
            TTNCurrentVal.Text = ""
            TXTPrefix.Text = ""
            TXTSufix.Text = ""
            TTNIncBy.Text = ""
            TTNMaximum.Text = ""
            TXTPresentYear.Text = ""
            TXTPresentMonth.Text = ""
            TTNFormatDigit.Text = ""
            HDN_HDU_PK_ID.Value = ""
            HDN_URL.Value = ""
            HdnDynTlBrChange.Value = ""
            HDNDisableAll.Value = ""
        Catch
            Throw
        End Try
    End Function
    Public Function FnClearParentFrmKeyCtls()
        Try
        Catch
            Throw
        End Try
    End Function
    Public Function FnClearKeyCtls()
        Try
            DTXTPurpose.Text = ""
            TXTPurpose.Text = ""
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Focus is set on TXTLocation only when it is enabled; a disabled control is skipped and focus
    ''' stays where it was.
    ''' </summary>
    Public Function FnFocusToFirstCtl()
        Try
            If IsChildPage = True Then
                If TXTLocation.Enabled = True Then
                    SetFocus("TXTLocation")
                End If
            Else
                If TXTLocation.Enabled = True Then
                    SetFocus("TXTLocation")
                End If
            End If
        Catch
            Throw
        End Try
    End Function
    Public Function FnEnableParentFrmCtls(ByVal Enabled As Boolean)
        Try
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Grid, add button and all non-key inputs follow one flag. The add button is an HTML control,
    ''' so it takes the inverted value through Disabled.
    ''' </summary>
    Public Function FnEnableCtls(ByVal Enabled As Boolean)
        Try
            GRDGRDItems.Enabled = Enabled
            btnAddToGRDGRDItems.Disabled = Not Enabled
            TXTLocation.Enabled = Enabled
            TTNInitialVal.Enabled = Enabled
            TTNCurrentVal.Enabled = Enabled
            TXTPrefix.Enabled = Enabled
            TXTSufix.Enabled = Enabled
            TTNIncBy.Enabled = Enabled
            TTNMaximum.Enabled = Enabled
            TXTPresentYear.Enabled = Enabled
            TXTPresentMonth.Enabled = Enabled
            TTNFormatDigit.Enabled = Enabled
        Catch
            Throw
        End Try
    End Function
    Public Function FnEnableParentFrmBtnCtls(ByVal Enabled As Boolean)
        Try
        Catch
            Throw
        End Try
    End Function
    Public Function FnEnableBtnCtls(ByVal Enabled As Boolean)
        Try
        Catch
            Throw
        End Try
    End Function
    Public Function FnEnableParentFrmKeyCtls(ByVal Enabled As Boolean)
        Try
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' TXTPurpose is the only key input switched here; FnShowNonKeyFlds always passes the opposite
    ''' of the flag it gives FnEnableCtls.
    ''' </summary>
    Public Function FnEnableKeyCtls(ByVal Enabled As Boolean)
        Try
            TXTPurpose.Enabled = Enabled
        Catch
            Throw
        End Try
    End Function
    Public Function FnEnableParentFrmSubKeyCtls(ByVal Enabled As Boolean)
        Try
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Toggles the lookup button next to TXTPurpose. The Class attribute is removed before a new
    ''' one is added, so the element carries either "find" or "finddisabled" and never both.
    ''' </summary>
    Public Function FnEnableSubKeyCtls(ByVal Enabled As Boolean)
        Try
            TTFTXTPurpose.Disabled = Not Enabled
            TTFTXTPurpose.Attributes.Remove("Class")
            If Enabled Then
                TTFTXTPurpose.Attributes.Add("Class", "find")
            Else
                TTFTXTPurpose.Attributes.Add("Class", "finddisabled")
            End If
        Catch
            Throw
        End Try
    End Function
    Public Function FnEnableParentFrmSubCtls(ByVal Enabled As Boolean)
        Try
        Catch
            Throw
        End Try
    End Function
    Public Function FnEnableSubCtls(ByVal Enabled As Boolean)
        Try
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' When SetXml is True, puts the CtlName column of row 0 of TableName into the hidden Hdnxml
    ''' field. When it is False, nothing happens. The table must hold a row, and CStr fails with
    ''' InvalidCastException if the column holds DBNull.
    ''' </summary>
    Public Function FnGetOrSetAddDet(ByVal CtlName As String, ByVal TableName As String, ByVal SetXml As Boolean)
        Try
            If SetXml = True Then
                Hdnxml.Value = CStr(dsFlds.Tables(TableName).Rows(0).Item(CtlName))
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Resets the dataset instead of removing rows. Each table keeps its row 0, with text columns
    ''' set to "" and numeric columns set to 0, so later reads and writes still find a row. Missing
    ''' rows are created first, as in FnAssignToDataset.
    ''' </summary>
    Public Function FnClearDataset()
        Dim DRNSAMtSeqInitial As DataRow
        Dim DRNTBLCONTROL As DataRow
        Dim DRNTBLCONTROLDEF As DataRow
        Dim DRNTBLOMTASK As DataRow
        Dim DR_SAMtSeqInitial As DataRow
        Dim DR_TBLCONTROL As DataRow
        Dim DR_TBLCONTROLDEF As DataRow
        Try
            If dsFlds.Tables("SAM_tSeqInitial").Rows.Count <= 0 Then
                DRNSAMtSeqInitial = dsFlds.Tables("SAM_tSeqInitial").NewRow
                dsFlds.Tables("SAM_tSeqInitial").Rows.Add(DRNSAMtSeqInitial)
            End If
            DR_SAMtSeqInitial = dsFlds.Tables("SAM_tSeqInitial").Rows(0)
            DR_SAMtSeqInitial("DPurpose") = ""
            DR_SAMtSeqInitial("Purpose") = ""
            DR_SAMtSeqInitial("Location") = ""
            DR_SAMtSeqInitial("InitialVal") = 0
            DR_SAMtSeqInitial("CurrentVal") = 0
            DR_SAMtSeqInitial("Prefix") = ""
            DR_SAMtSeqInitial("Sufix") = ""
            DR_SAMtSeqInitial("IncBy") = 0
            DR_SAMtSeqInitial("Maximum") = 0
            DR_SAMtSeqInitial("PresentYear") = ""
            DR_SAMtSeqInitial("PresentMonth") = ""
            DR_SAMtSeqInitial("FormatDigit") = 0
            DR_SAMtSeqInitial = Nothing

            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                DRNTBLCONTROL = dsFlds.Tables("TBLCONTROL").NewRow
                dsFlds.Tables("TBLCONTROL").Rows.Add(DRNTBLCONTROL)
            End If
            DR_TBLCONTROL = dsFlds.Tables("TBLCONTROL").Rows(0)
            DR_TBLCONTROL("OprBrID") = ""
            DR_TBLCONTROL("GRDItems_GrdXml") = ""
            DR_TBLCONTROL("GRDItems_TotXml") = ""
            DR_TBLCONTROL("GRDItems_DelRows") = ""
            DR_TBLCONTROL("GRDItems_GridRecCnt") = 0
            DR_TBLCONTROL = Nothing

            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                DRNTBLCONTROLDEF = dsFlds.Tables("TBLCONTROLDEF").NewRow
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(DRNTBLCONTROLDEF)
            End If
            DR_TBLCONTROLDEF = dsFlds.Tables("TBLCONTROLDEF").Rows(0)
            DR_TBLCONTROLDEF("HDU_PK_ID") = ""
            DR_TBLCONTROLDEF("URL") = ""
            DR_TBLCONTROLDEF("DynTlBrChange") = ""
            DR_TBLCONTROLDEF("DisableAll") = ""
            DR_TBLCONTROLDEF = Nothing

            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                DRNTBLOMTASK = dsFlds.Tables("TBLOMTASK").NewRow
                dsFlds.Tables("TBLOMTASK").Rows.Add(DRNTBLOMTASK)
            End If
            ProcClearOMTaskDS(dsFlds)
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Switches the form between key entry and detail entry. With ShwNonKeyflds True, the detail
    ''' controls are enabled, while TXTPurpose and its lookup button are disabled and focus goes to
    ''' TXTLocation. With False, the opposite holds and focus goes to TXTPurpose.
    ''' </summary>
    Public Function FnShowNonKeyFlds(ByVal ShwNonKeyflds As Boolean, Optional ByVal IsSetFocus As Boolean = True)
        Try
            ' On a child page the parent-frame groups are disabled whatever the flag says;
            ' otherwise they follow the same key and non-key split as this page's own controls.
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
            ' IsSetFocus lets a caller change enablement without moving the cursor; it defaults to
            ' True.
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
    ''' <summary>
    ''' Focus is set on the key field TXTPurpose only when it is enabled.
    ''' </summary>
    Public Function FnFocusToFirstKCtl()
        Try
            If IsChildPage = True Then
                If TXTPurpose.Enabled = True Then
                    SetFocus("TXTPurpose")
                End If
            Else
                If TXTPurpose.Enabled = True Then
                    SetFocus("TXTPurpose")
                End If
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Server round trip. The controls are first copied into dsFlds so the request reflects what
    ''' the user typed. evDateTime is then stamped, the dataset is serialized and passed to
    ''' FnSetToDB, and element 1 of the reply is parsed back into dsFlds. Element 0 is returned, and
    ''' tasks named in the reply are run last.
    ''' </summary>
    Public Function FnExecuteValues()
        Dim StrProcOutPut() As String
        Try
            FnAssignToDataset()
            ' The timestamp is the date formatted with Global_asax.DateFormat, two spaces, then
            ' TimeSpan text such as "14:05:09.5000000".
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            StrProcOutPut = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(StrProcOutPut(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnExecuteValues = StrProcOutPut(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try

    End Function
    ''' <summary>
    ''' Follows the same path as FnExecuteValues, through FnSetToDB, and returns element 0 of its
    ''' output.
    ''' </summary>
    Public Function FnPrintValues()
        Dim StrProcOutPut() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            StrProcOutPut = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(StrProcOutPut(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnPrintValues = StrProcOutPut(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Same round trip as FnExecuteValues, but it goes through FnCallFrmUIEvent with the name of
    ''' the control and the event that fired. The string returned is element 0 of that call's
    ''' output.
    ''' </summary>
    Public Function FnUIEventRtnFuncs(ByVal CtlName As String, ByVal EventName As String) As String
        Dim StrProcOutPut() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            StrProcOutPut = objOMan.FnCallFrmUIEvent(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), CtlName, EventName, blnAllowOverride)
            objXmlMsg.FuncGetXMLString(StrProcOutPut(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnUIEventRtnFuncs = StrProcOutPut(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Unlike the other round trips, this does not call FnAssignToDataset first. The dataset is
    ''' sent to FnInitPage as it stands, without the current control values.
    ''' </summary>
    Public Function FnPageInitFuncs() As String
        Dim StrProcOutPut() As String
        Try
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            StrProcOutPut = objOMan.FnInitPage(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(StrProcOutPut(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnPageInitFuncs = StrProcOutPut(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Splits Value on "|". When FnName is not empty, it builds one JavaScript call per piece:
    ''' "A|B" with "FnExecuteTasks" gives "FnExecuteTasks('A');FnExecuteTasks('B');". When FnName is
    ''' empty, it passes each piece to FnExeCuteServerTasks and returns nothing.
    ''' </summary>
    Private Function FnSplitTaskGrp(ByVal Value As String, ByVal FnName As String) As String
        Try
            Dim Strtmp() As String
            Dim i As Integer
            Strtmp = Split(Value, "|")
            For i = 0 To Strtmp.Length - 1
                If FnName <> "" Then
                    FnSplitTaskGrp = FnSplitTaskGrp & FnName & "('" & Strtmp(i) & "');"
                Else
                    FnExeCuteServerTasks(Strtmp(i))
                End If
            Next

        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Reads evTaskName from the dataset just returned and keeps it in ViewState under ScrTaskName.
    ''' If it is not empty, the tasks are run in three steps: a client startup script is registered,
    ''' the server-side tasks run, and AsgnEntColintoStorage is called.
    ''' </summary>
    Public Function FnExecuteTask(Optional ByVal IsFromPB As Boolean = False) As String
        Try

            Me.ViewState("ScrTaskName") = FnRtnColValue("evTaskName")
            Dim SrvrMSG As String
            If Me.ViewState("ScrTaskName") <> "" Then
                SrvrMSG = "<SCRIPT language='javascript'>" & FnSplitTaskGrp(CStr(Me.ViewState("ScrTaskName")), "FnExecuteTasks") & "</SCRIPT>"
                ' The two script keys are different because RegisterStartupScript ignores a second
                ' registration under a key already used. A call with IsFromPB True can therefore
                ' add its script in a request where a default call already registered one. Every
                ' caller in this class passes False.
                If IsFromPB <> True Then
                    RegisterStartupScript("ExecuteTask", SrvrMSG)
                Else
                    RegisterStartupScript("DefaultExecuteTask", SrvrMSG)
                End If
                ' The same task list is split again with an empty function name, so each task also
                ' runs on the server during this request, before the client script runs in the
                ' browser.
                FnSplitTaskGrp(CStr(Me.ViewState("ScrTaskName")), "")
                AsgnEntColintoStorage()
            End If

        Catch
            Throw
        End Try
    End Function

End Class
End Namespace
