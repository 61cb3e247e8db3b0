Namespace WELNONO
Partial Public Class UL_FRWBusnsRuleLink_View
    Inherits System.Web.UI.Page

#Region "FnInitDataset"
    ''' <summary>
    ''' Builds dsFlds, the DataSet named DETAIL, with the tables of the Add page (the same object
    ''' manager reads them and the two pages hand the dataset to each other through the session).
    ''' Every table holds one DBNull row.
    ''' </summary>
    Function FnInitDataset()
        Try
            Dim drFlds As DataRow
            Dim ColumnList As DataColumnCollection
            ' Creates a new DataSet, which replaces any dsFlds loaded earlier, for example by
            ' GetDsfldsFrmSession. Calling this after a load therefore discards the loaded values.
            dsFlds = New DataSet()
            dsFlds.DataSetName = "DETAIL"

            ' Tables and columns are found by these string names in FnAssignToDataset,
            ' FnRetriveFromDs and FnClearDataset, so a rename here has to be repeated in each of
            ' those methods.
            dsFlds.Tables.Add("FRW_tBRuleLnk")
            drFlds = dsFlds.Tables("FRW_tBRuleLnk").NewRow()
            dsFlds.Tables("FRW_tBRuleLnk").Rows.Add(drFlds)
            ColumnList = dsFlds.Tables("FRW_tBRuleLnk").Columns
            ' Each "D"-prefixed column is filled from the DTXT control of the same field, and its
            ' plain partner from the TXT control. DCallerType has no control source.
            ColumnList.Add("DCallerType", Type.GetType("System.String"))
            ColumnList.Add("CallerType", Type.GetType("System.String"))
            ColumnList.Add("DCallerTypeId", Type.GetType("System.String"))
            ColumnList.Add("CallerTypeId", Type.GetType("System.String"))
            ColumnList.Add("DBruleId", Type.GetType("System.String"))
            ColumnList.Add("BruleId", Type.GetType("System.String"))
            ColumnList.Add("DSuccessAction", Type.GetType("System.String"))
            ColumnList.Add("SuccessAction", Type.GetType("System.String"))
            ColumnList.Add("DFailureAction", Type.GetType("System.String"))
            ColumnList.Add("FailureAction", Type.GetType("System.String"))
            ' ChkOrder is the only Double column in this table. FnClearDataset resets it to 0
            ' rather than to "".
            ColumnList.Add("ChkOrder", Type.GetType("System.Double"))
            ColumnList.Add("Operation", Type.GetType("System.String"))

            dsFlds.Tables.Add("TBLCONTROL")
            drFlds = dsFlds.Tables("TBLCONTROL").NewRow()
            dsFlds.Tables("TBLCONTROL").Rows.Add(drFlds)
            ColumnList = dsFlds.Tables("TBLCONTROL").Columns
            ColumnList.Add("GRDBRDetails_GrdXml", Type.GetType("System.String"))
            ColumnList.Add("GRDBRDetails_TotXml", Type.GetType("System.String"))
            ColumnList.Add("GRDBRDetails_DelRows", Type.GetType("System.String"))
            ' The grid's record count is kept as Int32 and read back with the "Int32" form of
            ' FnChkDBNull.
            ColumnList.Add("GRDBRDetails_GridRecCnt", Type.GetType("System.Int32"))
            ColumnList.Add("OprBrID", Type.GetType("System.String"))

            dsFlds.Tables.Add("TBLCONTROLDEF")
            drFlds = dsFlds.Tables("TBLCONTROLDEF").NewRow()
            dsFlds.Tables("TBLCONTROLDEF").Rows.Add(drFlds)
            ColumnList = dsFlds.Tables("TBLCONTROLDEF").Columns
            ColumnList.Add("HDU_PK_ID", Type.GetType("System.String"))
            ColumnList.Add("URL", Type.GetType("System.String"))
            ColumnList.Add("DynTlBrChange", Type.GetType("System.String"))
            ColumnList.Add("DisableAll", Type.GetType("System.String"))

            ' This table is passed whole to ProcClearOMTaskDS before values are sent, and to
            ' FnGetOMTaskGroup after values are shown.
            dsFlds.Tables.Add("TBLOMTASK")
            drFlds = dsFlds.Tables("TBLOMTASK").NewRow()
            dsFlds.Tables("TBLOMTASK").Rows.Add(drFlds)
            ColumnList = dsFlds.Tables("TBLOMTASK").Columns
            ColumnList.Add("CTLID", Type.GetType("System.String"))
            ColumnList.Add("ENABLE", Type.GetType("System.String"))
            ColumnList.Add("VISIBLE", Type.GetType("System.String"))
            ColumnList.Add("READONLY", Type.GetType("System.String"))
            ColumnList.Add("ROWHIDE", Type.GetType("System.String"))
            ColumnList.Add("CLEARCTL", Type.GetType("System.String"))
            ColumnList.Add("FOCUSTOCTRL", Type.GetType("System.String"))
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "FnAssignToDataset / FnRetriveFromDs"
    ''' <summary>
    ''' Copies the controls into row 0 of each table. This screen shows the caller type only as
    ''' the list, so DCallerType keeps the value it came with.
    ''' </summary>
    Function FnAssignToDataset()
        ' Each table first gets a row if it is empty, so the With blocks can always use Rows(0).
        ' FnExecuteValues, FnPrintValues and FnUIEventRtnFuncs call this first; FnPageInitFuncs
        ' does not.
        Try
            If dsFlds.Tables("FRW_tBRuleLnk").Rows.Count <= 0 Then
                dsFlds.Tables("FRW_tBRuleLnk").Rows.Add(dsFlds.Tables("FRW_tBRuleLnk").NewRow)
            End If
            With dsFlds.Tables("FRW_tBRuleLnk").Rows(0)
                ' SelectedItem is read directly, so an item of CBOCallerType must be selected when
                ' this runs. For example, after FnClearKeyCtls a value has to be chosen again
                ' first.
                .Item("CallerType") = CBOCallerType.SelectedItem.Value.ToString()
                .Item("DCallerTypeId") = DTXTCallerTypeId.Text.ToString()
                .Item("CallerTypeId") = TXTCallerTypeId.Text.ToString()
                .Item("DBruleId") = DTXTBruleId.Text.ToString()
                .Item("BruleId") = TXTBruleId.Text.ToString()
                .Item("DSuccessAction") = DTXTSuccessAction.Text.ToString()
                .Item("SuccessAction") = TXTSuccessAction.Text.ToString()
                .Item("DFailureAction") = DTXTFailureAction.Text.ToString()
                .Item("FailureAction") = TXTFailureAction.Text.ToString()
                ' The Double column is filled from NumericValue, but FnRetriveFromDs writes it
                ' back through Text.
                .Item("ChkOrder") = TXTChkOrder.NumericValue
                .Item("Operation") = TXTOperation.Text.ToString()
            End With

            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                dsFlds.Tables("TBLCONTROL").Rows.Add(dsFlds.Tables("TBLCONTROL").NewRow)
            End If
            With dsFlds.Tables("TBLCONTROL").Rows(0)
                ' The grid's state travels as three strings (grid XML, totals XML, deleted rows)
                ' plus the record count. FnRetriveFromDs writes all four back through the same
                ' properties.
                .Item("GRDBRDetails_GrdXml") = GRDGRDBRDetails.GetGridXml
                .Item("GRDBRDetails_TotXml") = GRDGRDBRDetails.GetTotXml
                .Item("GRDBRDetails_DelRows") = GRDGRDBRDetails.GetDelRows
                .Item("GRDBRDetails_GridRecCnt") = GRDGRDBRDetails.GetRecCnt
                .Item("OprBrID") = HDNOprBrID.Value.ToString()
            End With

            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(dsFlds.Tables("TBLCONTROLDEF").NewRow)
            End If
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                .Item("HDU_PK_ID") = HDN_HDU_PK_ID.Value.ToString()
                .Item("URL") = HDN_URL.Value.ToString()
                .Item("DynTlBrChange") = HdnDynTlBrChange.Value.ToString()
                .Item("DisableAll") = HDNDisableAll.Value.ToString()
            End With

            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                dsFlds.Tables("TBLOMTASK").Rows.Add(dsFlds.Tables("TBLOMTASK").NewRow)
            End If
            ProcClearOMTaskDS(dsFlds)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Shows row 0 of each table in the controls and the status bar.
    ''' </summary>
    Function FnRetriveFromDs()
        ' Reverses FnAssignToDataset. The four status-bar values come from the entity values
        ' through FnRtnColValue, not from dsFlds.
        Try
            sbRecStatus.InnerText = FnRtnColValue("evRecStatus")
            sbRecModifiedStatus.InnerText = FnRtnColValue("evRecModifiedStatus")
            sbModifiedBy.InnerText = FnRtnColValue("evModifiedBy")
            sbModifiedDate.InnerText = FnRtnColValue("evModifiedDate")

            If dsFlds.Tables("FRW_tBRuleLnk").Rows.Count <= 0 Then
                dsFlds.Tables("FRW_tBRuleLnk").Rows.Add(dsFlds.Tables("FRW_tBRuleLnk").NewRow)
            End If
            With dsFlds.Tables("FRW_tBRuleLnk").Rows(0)
                'The stored value ("" after FnClearDataset) must be an item of the list
                CBOCallerType.ClearSelection()
                ' ClearSelection comes first, so only the item found by value ends up selected.
                CBOCallerType.Items.FindByValue(FnChkDBNull(.Item("CallerType"), "String")).Selected = True
                DTXTCallerTypeId.Text = FnChkDBNull(.Item("DCallerTypeId"), "String")
                TXTCallerTypeId.Text = FnChkDBNull(.Item("CallerTypeId"), "String")
                DTXTBruleId.Text = FnChkDBNull(.Item("DBruleId"), "String")
                TXTBruleId.Text = FnChkDBNull(.Item("BruleId"), "String")
                DTXTSuccessAction.Text = FnChkDBNull(.Item("DSuccessAction"), "String")
                TXTSuccessAction.Text = FnChkDBNull(.Item("SuccessAction"), "String")
                DTXTFailureAction.Text = FnChkDBNull(.Item("DFailureAction"), "String")
                TXTFailureAction.Text = FnChkDBNull(.Item("FailureAction"), "String")
                TXTChkOrder.Text = FnChkDBNull(.Item("ChkOrder"), "Double")
                TXTOperation.Text = FnChkDBNull(.Item("Operation"), "String")
            End With

            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                dsFlds.Tables("TBLCONTROL").Rows.Add(dsFlds.Tables("TBLCONTROL").NewRow)
            End If
            With dsFlds.Tables("TBLCONTROL").Rows(0)
                GRDGRDBRDetails.GetGridXml = FnChkDBNull(.Item("GRDBRDetails_GrdXml"), "String")
                GRDGRDBRDetails.GetTotXml = FnChkDBNull(.Item("GRDBRDetails_TotXml"), "String")
                GRDGRDBRDetails.GetDelRows = FnChkDBNull(.Item("GRDBRDetails_DelRows"), "String")
                GRDGRDBRDetails.GetRecCnt = FnChkDBNull(.Item("GRDBRDetails_GridRecCnt"), "Int32")
                HDNOprBrID.Value = FnChkDBNull(.Item("OprBrID"), "String")
            End With

            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(dsFlds.Tables("TBLCONTROLDEF").NewRow)
            End If
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                HDN_HDU_PK_ID.Value = FnChkDBNull(.Item("HDU_PK_ID"), "String")
                HDN_URL.Value = FnChkDBNull(.Item("URL"), "String")
                HdnDynTlBrChange.Value = FnChkDBNull(.Item("DynTlBrChange"), "String")
                HDNDisableAll.Value = FnChkDBNull(.Item("DisableAll"), "String")
            End With

            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                dsFlds.Tables("TBLOMTASK").Rows.Add(dsFlds.Tables("TBLOMTASK").NewRow)
            End If
            ' Only runs after a TBLOMTASK row is guaranteed to exist.
            FnGetOMTaskGroup(dsFlds)
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "FnClearDataset"
    ''' <summary>
    ''' Resets row 0 of each table to "" (0 in the numeric columns); the controls are not touched.
    ''' </summary>
    Function FnClearDataset()
        ' Writes into row 0 only. Unlike FnInitDataset it keeps the dataset, its tables and any
        ' extra rows, and writes "" and 0 where FnInitDataset leaves DBNull.
        Try
            If dsFlds.Tables("FRW_tBRuleLnk").Rows.Count <= 0 Then
                dsFlds.Tables("FRW_tBRuleLnk").Rows.Add(dsFlds.Tables("FRW_tBRuleLnk").NewRow)
            End If
            With dsFlds.Tables("FRW_tBRuleLnk").Rows(0)
                ' Clears DCallerType as well, although FnAssignToDataset never writes that column.
                .Item("DCallerType") = ""
                .Item("CallerType") = ""
                .Item("DCallerTypeId") = ""
                .Item("CallerTypeId") = ""
                .Item("DBruleId") = ""
                .Item("BruleId") = ""
                .Item("DSuccessAction") = ""
                .Item("SuccessAction") = ""
                .Item("DFailureAction") = ""
                .Item("FailureAction") = ""
                .Item("ChkOrder") = 0
                .Item("Operation") = ""
            End With

            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                dsFlds.Tables("TBLCONTROL").Rows.Add(dsFlds.Tables("TBLCONTROL").NewRow)
            End If
            With dsFlds.Tables("TBLCONTROL").Rows(0)
                .Item("GRDBRDetails_GrdXml") = ""
                .Item("GRDBRDetails_TotXml") = ""
                .Item("GRDBRDetails_DelRows") = ""
                .Item("GRDBRDetails_GridRecCnt") = 0
                .Item("OprBrID") = ""
            End With

            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(dsFlds.Tables("TBLCONTROLDEF").NewRow)
            End If
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                .Item("HDU_PK_ID") = ""
                .Item("URL") = ""
                .Item("DynTlBrChange") = ""
                .Item("DisableAll") = ""
            End With

            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                dsFlds.Tables("TBLOMTASK").Rows.Add(dsFlds.Tables("TBLOMTASK").NewRow)
            End If
            ProcClearOMTaskDS(dsFlds)
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Clear Controls"
    'This screen has no parent-form controls
    Function FnClearParentFrmCtls()
        Try
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Clears the non-key fields, the grid and the hidden values; the key fields are left for
    ''' FnClearKeyCtls.
    ''' </summary>
    Function FnClearCtls()
        ' HDNOprBrID is not cleared here, unlike the other hidden fields. The grid is emptied
        ' through ClearGrid rather than through the dataset.
        Try
            GRDGRDBRDetails.ClearGrid()
            DTXTBruleId.Text = ""
            TXTBruleId.Text = ""
            DTXTSuccessAction.Text = ""
            TXTSuccessAction.Text = ""
            DTXTFailureAction.Text = ""
            TXTFailureAction.Text = ""
            TXTChkOrder.Text = ""
            TXTOperation.Text = ""
            HDN_HDU_PK_ID.Value = ""
            HDN_URL.Value = ""
            HdnDynTlBrChange.Value = ""
            HDNDisableAll.Value = ""
        Catch
            Throw
        End Try
    End Function

    Function FnClearParentFrmKeyCtls()
        Try
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' After this no caller-type item is selected. FnAssignToDataset needs one again before it
    ''' runs.
    ''' </summary>
    Function FnClearKeyCtls()
        Try
            CBOCallerType.ClearSelection()
            DTXTCallerTypeId.Text = ""
            TXTCallerTypeId.Text = ""
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Focus"
    Function FnFocusToFirstCtl()
        Try
            ' The focus call is made only when the box is enabled. After FnShowNonKeyFlds(False)
            ' this therefore does nothing.
            If TXTBruleId.Enabled Then SetFocus("TXTBruleId")
        Catch
            Throw
        End Try
    End Function

    Function FnFocusToFirstKCtl()
        Try
            ' Focuses the caller-type list only when it is enabled, which is the case after
            ' FnShowNonKeyFlds(False).
            If CBOCallerType.Enabled Then SetFocus("CBOCallerType")
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Enable Controls"
    Function FnEnableParentFrmCtls(ByVal Enabled As Boolean)
        Try
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' The add button takes a Disabled flag, so it gets the inverse of Enabled. The D-prefixed text
    ''' boxes are not changed here.
    ''' </summary>
    Function FnEnableCtls(ByVal Enabled As Boolean)
        Try
            GRDGRDBRDetails.Enabled = Enabled
            btnAddToGRDGRDBRDetails.Disabled = Not Enabled
            TXTBruleId.Enabled = Enabled
            TXTSuccessAction.Enabled = Enabled
            TXTFailureAction.Enabled = Enabled
            TXTChkOrder.Enabled = Enabled
            TXTOperation.Enabled = Enabled
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' This method has no statements, so the FnEnableBtnCtls(True) calls in the action handlers
    ''' change nothing.
    ''' </summary>
    Function FnEnableBtnCtls(ByVal Enabled As Boolean)
        Try
        Catch
            Throw
        End Try
    End Function

    Function FnEnableParentFrmKeyCtls(ByVal Enabled As Boolean)
        Try
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Toggles only the list and TXTCallerTypeId. DTXTCallerTypeId is not touched.
    ''' </summary>
    Function FnEnableKeyCtls(ByVal Enabled As Boolean)
        Try
            CBOCallerType.Enabled = Enabled
            TXTCallerTypeId.Enabled = Enabled
        Catch
            Throw
        End Try
    End Function

    Function FnEnableParentFrmSubKeyCtls(ByVal Enabled As Boolean)
        Try
        Catch
            Throw
        End Try
    End Function

    'The finder of the key field takes the "find" or "finddisabled" style
    Function FnEnableSubKeyCtls(ByVal Enabled As Boolean)
        Try
            TTFTXTCallerTypeId.Disabled = Not Enabled
            ' The old class is removed before the new one is added, so exactly one of "find" and
            ' "finddisabled" remains.
            TTFTXTCallerTypeId.Attributes.Remove("Class")
            If Enabled Then
                TTFTXTCallerTypeId.Attributes.Add("Class", "find")
            Else
                TTFTXTCallerTypeId.Attributes.Add("Class", "finddisabled")
            End If
        Catch
            Throw
        End Try
    End Function

    Function FnEnableParentFrmSubCtls(ByVal Enabled As Boolean)
        Try
        Catch
            Throw
        End Try
    End Function

    'The non-key fields of this screen have no finder
    Function FnEnableSubCtls(ByVal Enabled As Boolean)
        Try
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' The key fields are always enabled opposite to the non-key fields; on a child page the
    ''' parent frame stays disabled.
    ''' </summary>
    Function FnShowNonKeyFlds(ByVal ShwNonKeyflds As Boolean, Optional ByVal IsSetFocus As Boolean = True)
        ' Example: with ShwNonKeyflds True on a page that is not a child, the non-key boxes and
        ' grid are enabled, CBOCallerType and TXTCallerTypeId are disabled, and the finder gets
        ' "finddisabled". TXTBruleId is then focused unless IsSetFocus is False.
        Try
            If IsChildPage Then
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
            If IsSetFocus Then
                If ShwNonKeyflds Then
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

#Region "OM Calls"
    'Execute: controls to dataset, evDateTime stamp, FnSetToDB, reply back into the page
    Function FnExecuteValues()
        ' Control values are copied and evDateTime restamped before the XML is built, so the
        ' request carries the current screen. strVal(0) is the result the callers compare with
        ' "-1", and strVal(1) is the reply read back into ColnEntVar and dsFlds before
        ' FnExecuteTask(False) runs.
        Try
            Dim strVal As String()
            FnAssignToDataset()
            ' The stamp is the date in Global_asax.DateFormat, two spaces, then
            ' TimeOfDay.ToString(), which has the form hh:mm:ss followed by a seven-digit fraction
            ' when the fraction is not zero.
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            strVal = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strVal(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnExecuteValues = strVal(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    'Print: the same round trip; the report address comes back in TBLCONTROLDEF.URL
    Function FnPrintValues()
        Try
            Dim strVal As String()
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            strVal = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strVal(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnPrintValues = strVal(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Makes the same round trip as FnExecuteValues, but sends it through FnCallFrmUIEvent together
    ''' with the control name and event name that raised it.
    ''' </summary>
    Function FnUIEventRtnFuncs(ByVal CtlName As String, ByVal EventName As String) As String
        Try
            Dim strVal As String()
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            strVal = objOMan.FnCallFrmUIEvent(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), CtlName, EventName, blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strVal(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnUIEventRtnFuncs = strVal(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    'Sends dsFlds as it stands, without the control values
    Function FnPageInitFuncs() As String
        ' dsFlds must already exist, for example from FnInitDataset or the session, because it is
        ' serialized exactly as it stands.
        Try
            Dim strVal As String()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            strVal = objOMan.FnInitPage(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strVal(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnPageInitFuncs = strVal(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "SplitTasks"
    ''' <summary>
    ''' With a function name, turns "A|B" into "Fn('A');Fn('B');"; with an empty name, runs each
    ''' task on the server and returns Nothing.
    ''' </summary>
    Private Function FnSplitTaskGrp(ByVal Value As String, ByVal FnName As String) As String
        ' Example: Value "A|B" with FnName "Show" returns "Show('A');Show('B');". An empty Value
        ' still splits into one empty piece, giving "Show('');", or a single
        ' FnExeCuteServerTasks("") call when FnName is empty.
        Try
            Dim strToSplit() As String = Split(Value, "|")
            Dim intIndex As Integer
            For intIndex = 0 To strToSplit.Length - 1
                If FnName <> "" Then
                    ' The result starts as Nothing, and concatenating onto Nothing yields plain
                    ' text. Each task is placed between single quotes exactly as it appears in
                    ' Value.
                    FnSplitTaskGrp = FnSplitTaskGrp & FnName & "('" & strToSplit(intIndex) & "');"
                Else
                    FnExeCuteServerTasks(strToSplit(intIndex))
                End If
            Next
        Catch
            Throw
        End Try
    End Function
#End Region

End Class
End Namespace
