' Moves the state of a business-rule link form between the page's web controls and the shared
' DataSet dsFlds, which holds four single-row tables: the FRW_tBRuleLnk fields, grid and
' hidden-field state in TBLCONTROL, page-definition hidden values in TBLCONTROLDEF, and TBLOMTASK.
' FnInitDataset builds that schema, FnAssignToDataset copies controls into row 0 of each table,
' FnRetriveFromDs copies row 0 back into the controls, and FnClearDataset blanks the row. The
' execute, print, UI-event and page-init functions serialize dsFlds through objXmlMsg, hand it to
' objOMan, load the returned XML back into dsFlds and then call FnExecuteTask(False). The enable
' and show functions switch key and non-key controls in opposite directions.
#Region "Imports"
Imports System
Imports System.Data
Imports System.Math
Imports System.Data.SqlClient
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports Microsoft.VisualBasic
Imports TTComponents
Imports TTDBCommon
Imports TTSelector
Imports TTTextProcessing
Imports TTDateFunctions
Imports TTCache
Imports TTControls.XmlMessage
Imports TTCustomProcess

#End Region

Namespace WELNONO
    Partial Public Class UL_FRWBusnsRuleLink_Add
        Inherits System.Web.UI.Page

#Region "FnInitDataset"
        ''' <summary>
        ''' Builds dsFlds from scratch with the table and column names that the other functions in
        ''' this class index by string, so a column renamed here must also be renamed in the assign,
        ''' retrieve and clear functions.
        ''' </summary>
        Function FnInitDataset()
            Try

                ' Assigns a new DataSet to the shared field, so anything captured earlier in
                ' dsFlds is discarded.
                dsFlds = New DataSet()
                Dim drFlds As DataRow
                dsFlds.DataSetName = "DETAIL"
                dsFlds.Tables.Add("FRW_tBRuleLnk")
                drFlds = dsFlds.Tables("FRW_tBRuleLnk").NewRow()
                ' The row is added before the columns exist; each column added afterwards gives
                ' this row DBNull, so after this function every table holds exactly one row whose
                ' fields are all DBNull.
                dsFlds.Tables("FRW_tBRuleLnk").Rows.Add(drFlds)
                Dim ColumnList As DataColumnCollection
                ColumnList = dsFlds.Tables("FRW_tBRuleLnk").Columns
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
                ' ChkOrder is the only Double column in this table, which is why FnClearDataset
                ' writes 0 to it rather than an empty string.
                ColumnList.Add("ChkOrder", Type.GetType("System.Double"))
                ColumnList.Add("Operation", Type.GetType("System.String"))
                dsFlds.Tables.Add("TBLCONTROL")
                drFlds = dsFlds.Tables("TBLCONTROL").NewRow()
                dsFlds.Tables("TBLCONTROL").Rows.Add(drFlds)
                ColumnList = dsFlds.Tables("TBLCONTROL").Columns
                ' These four columns hold the grid's XML, totals, deleted rows and record count,
                ' so the grid can be rebuilt by FnRetriveFromDs after a round trip through
                ' objOMan.
                ColumnList.Add("GRDBRDetails_GrdXml", Type.GetType("System.String"))
                ColumnList.Add("GRDBRDetails_TotXml", Type.GetType("System.String"))
                ColumnList.Add("GRDBRDetails_DelRows", Type.GetType("System.String"))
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

                dsFlds.Tables.Add("TBLOMTASK")
                drFlds = dsFlds.Tables("TBLOMTASK").NewRow()
                dsFlds.Tables("TBLOMTASK").Rows.Add(drFlds)
                ColumnList = dsFlds.Tables("TBLOMTASK").Columns
                ' Neither FnAssignToDataset nor FnClearDataset writes these columns directly; they
                ' only ensure the row exists and then hand dsFlds to ProcClearOMTaskDS or
                ' FnGetOMTaskGroup.
                ColumnList.Add("CTLID", Type.GetType("System.String"))
                ColumnList.Add("ENABLE", Type.GetType("System.String"))
                ColumnList.Add("VISIBLE", Type.GetType("System.String"))
                ColumnList.Add("READONLY", Type.GetType("System.String"))
                ColumnList.Add("ROWHIDE", Type.GetType("System.String"))
                ColumnList.Add("CLEARCTL", Type.GetType("System.String"))
                ColumnList.Add("FOCUSTOCTRL", Type.GetType("System.String"))
            Catch ex As Exception
                Throw ex
            End Try
        End Function
#End Region
#Region "FnAssignToDataset"
        ''' <summary>
        ''' Copies the current control values into row 0 of each table; every function that sends
        ''' dsFlds to objOMan, except FnPageInitFuncs, calls this first so the outgoing XML reflects
        ''' what is on screen.
        ''' </summary>
        Function FnAssignToDataset()
            Try
                ' Re-adds row 0 if the table was emptied, for example by XML loaded back from
                ' objOMan, because the With block below indexes Rows(0) unconditionally.
                If dsFlds.Tables("FRW_tBRuleLnk").Rows.Count <= 0 Then
                    Dim drFRW_tBRuleLnk As DataRow
                    drFRW_tBRuleLnk = dsFlds.Tables("FRW_tBRuleLnk").NewRow
                    dsFlds.Tables("FRW_tBRuleLnk").Rows.Add(drFRW_tBRuleLnk)
                End If
                With dsFlds.Tables("FRW_tBRuleLnk").Rows(0)
                    .Item("DCallerType") = DCBOCallerType.Text.ToString()
                    ' SelectedItem is Nothing when the list has no selection, so both drop-downs
                    ' must have an item selected before this runs, otherwise the call throws and
                    ' the exception is rethrown.
                    .Item("CallerType") = CBOCallerType.SelectedItem.Value.ToString()
                    .Item("DCallerTypeId") = DTXTCallerTypeId.Text.ToString()
                    .Item("CallerTypeId") = TXTCallerTypeId.Text.ToString()
                    .Item("DBruleId") = DTXTBruleId.Text.ToString()
                    .Item("BruleId") = TXTBruleId.Text.ToString()
                    .Item("DSuccessAction") = DTXTSuccessAction.Text.ToString()
                    .Item("SuccessAction") = TXTSuccessAction.Text.ToString()
                    .Item("DFailureAction") = DTXTFailureAction.Text.ToString()
                    .Item("FailureAction") = TXTFailureAction.Text.ToString()
                    ' The numeric control's NumericValue goes into the Double column, while
                    ' FnRetriveFromDs writes back through its Text property.
                    .Item("ChkOrder") = TTNChkOrder.NumericValue
                    .Item("Operation") = CBOOperation.SelectedItem.Value.ToString()
                End With

                If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                    Dim drTBLCONTROL As DataRow
                    drTBLCONTROL = dsFlds.Tables("TBLCONTROL").NewRow
                    dsFlds.Tables("TBLCONTROL").Rows.Add(drTBLCONTROL)
                End If
                With dsFlds.Tables("TBLCONTROL").Rows(0)
                    .Item("GRDBRDetails_GrdXml") = GRDGRDBRDetails.GetGridXml
                    .Item("GRDBRDetails_TotXml") = GRDGRDBRDetails.GetTotXml
                    .Item("GRDBRDetails_DelRows") = GRDGRDBRDetails.GetDelRows
                    ' GetRecCnt fills the Int32 column; the other grid values are stored as
                    ' strings.
                    .Item("GRDBRDetails_GridRecCnt") = GRDGRDBRDetails.GetRecCnt
                    .Item("OprBrID") = HDNOprBrID.Value.ToString()
                End With

                If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                    Dim drTBLCONTROLDEF As DataRow
                    drTBLCONTROLDEF = dsFlds.Tables("TBLCONTROLDEF").NewRow
                    dsFlds.Tables("TBLCONTROLDEF").Rows.Add(drTBLCONTROLDEF)
                End If
                With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                    .Item("HDU_PK_ID") = HDN_HDU_PK_ID.Value.ToString()
                    .Item("URL") = HDN_URL.Value.ToString()
                    .Item("DynTlBrChange") = HdnDynTlBrChange.Value.ToString()
                    .Item("DisableAll") = HDNDisableAll.Value.ToString()
                End With

                ' TBLOMTASK gets the same row guarantee before ProcClearOMTaskDS receives the
                ' whole DataSet.
                If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                    Dim drTBLOMTASK As DataRow
                    drTBLOMTASK = dsFlds.Tables("TBLOMTASK").NewRow
                    dsFlds.Tables("TBLOMTASK").Rows.Add(drTBLOMTASK)
                End If
                ProcClearOMTaskDS(dsFlds)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

#End Region
#Region "FnRetriveFromDs"
        ''' <summary>
        ''' Reverse of FnAssignToDataset: fills the controls from row 0 of each table, passing every
        ''' value through FnChkDBNull with the target type name so that DBNull fields, such as those
        ''' left by FnInitDataset, can be handled.
        ''' </summary>
        Function FnRetriveFromDs()

            Try
                '-- From DB Values
                sbRecStatus.InnerText = FnRtnColValue("evRecStatus")
                sbRecModifiedStatus.InnerText = FnRtnColValue("evRecModifiedStatus")

                sbModifiedBy.InnerText = FnRtnColValue("evModifiedBy")
                sbModifiedDate.InnerText = FnRtnColValue("evModifiedDate")
                If dsFlds.Tables("FRW_tBRuleLnk").Rows.Count <= 0 Then
                    Dim drFRW_tBRuleLnk As DataRow
                    drFRW_tBRuleLnk = dsFlds.Tables("FRW_tBRuleLnk").NewRow
                    dsFlds.Tables("FRW_tBRuleLnk").Rows.Add(drFRW_tBRuleLnk)
                End If
                With dsFlds.Tables("FRW_tBRuleLnk").Rows(0)
                    DCBOCallerType.Text = FnChkDBNull(.Item("DCallerType"), "String")
                    ' Clearing first leaves only the matched item selected. FindByValue returns
                    ' Nothing when the stored CallerType matches no list item, and setting
                    ' Selected on it then throws.
                    CBOCallerType.ClearSelection()
                    CBOCallerType.Items.FindByValue(FnChkDBNull(.Item("CallerType"), "String")).Selected = True
                    DTXTCallerTypeId.Text = FnChkDBNull(.Item("DCallerTypeId"), "String")
                    TXTCallerTypeId.Text = FnChkDBNull(.Item("CallerTypeId"), "String")
                    DTXTBruleId.Text = FnChkDBNull(.Item("DBruleId"), "String")
                    TXTBruleId.Text = FnChkDBNull(.Item("BruleId"), "String")
                    DTXTSuccessAction.Text = FnChkDBNull(.Item("DSuccessAction"), "String")
                    TXTSuccessAction.Text = FnChkDBNull(.Item("SuccessAction"), "String")
                    DTXTFailureAction.Text = FnChkDBNull(.Item("DFailureAction"), "String")
                    TXTFailureAction.Text = FnChkDBNull(.Item("FailureAction"), "String")
                    ' ChkOrder is converted as "Double" and written back as text into the numeric
                    ' control.
                    TTNChkOrder.Text = FnChkDBNull(.Item("ChkOrder"), "Double")
                    CBOOperation.ClearSelection()
                    CBOOperation.Items.FindByValue(FnChkDBNull(.Item("Operation"), "String")).Selected = True
                End With

                If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                    Dim drTBLCONTROL As DataRow
                    drTBLCONTROL = dsFlds.Tables("TBLCONTROL").NewRow
                    dsFlds.Tables("TBLCONTROL").Rows.Add(drTBLCONTROL)
                End If
                With dsFlds.Tables("TBLCONTROL").Rows(0)
                    ' Writing these grid properties restores the grid's rows, totals, deleted rows
                    ' and count from the strings saved by FnAssignToDataset.
                    GRDGRDBRDetails.GetGridXml = FnChkDBNull(.Item("GRDBRDetails_GrdXml"), "String")
                    GRDGRDBRDetails.GetTotXml = FnChkDBNull(.Item("GRDBRDetails_TotXml"), "String")
                    GRDGRDBRDetails.GetDelRows = FnChkDBNull(.Item("GRDBRDetails_DelRows"), "String")
                    GRDGRDBRDetails.GetRecCnt = FnChkDBNull(.Item("GRDBRDetails_GridRecCnt"), "Int32")
                    HDNOprBrID.Value = FnChkDBNull(.Item("OprBrID"), "String")
                End With

                If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                    Dim drTBLCONTROLDEF As DataRow
                    drTBLCONTROLDEF = dsFlds.Tables("TBLCONTROLDEF").NewRow
                    dsFlds.Tables("TBLCONTROLDEF").Rows.Add(drTBLCONTROLDEF)
                End If
                With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                    HDN_HDU_PK_ID.Value = FnChkDBNull(.Item("HDU_PK_ID"), "String")
                    HDN_URL.Value = FnChkDBNull(.Item("URL"), "String")
                    HdnDynTlBrChange.Value = FnChkDBNull(.Item("DynTlBrChange"), "String")
                    HDNDisableAll.Value = FnChkDBNull(.Item("DisableAll"), "String")
                End With

                If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                    Dim drTBLOMTASK As DataRow
                    drTBLOMTASK = dsFlds.Tables("TBLOMTASK").NewRow
                    dsFlds.Tables("TBLOMTASK").Rows.Add(drTBLOMTASK)
                End If
                ' The task table is read by FnGetOMTaskGroup instead of being copied field by
                ' field like the other tables.
                FnGetOMTaskGroup(dsFlds)

            Catch ex As Exception
                Throw ex
            End Try
        End Function
#End Region
#Region "FnClearCtls"
        Function FnClearParentFrmCtls()

            Try
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Blanks the non-key controls, the grid and the TBLCONTROLDEF hidden fields, but leaves
        ''' CallerType, CallerTypeId and HDNOprBrID alone; FnClearKeyCtls clears the key controls
        ''' separately, so the key fields survive a call to this function.
        ''' </summary>
        Function FnClearCtls()
            Try
                GRDGRDBRDetails.ClearGrid()
                DTXTBruleId.Text = ""
                TXTBruleId.Text = ""
                DTXTSuccessAction.Text = ""
                TXTSuccessAction.Text = ""
                DTXTFailureAction.Text = ""
                TXTFailureAction.Text = ""
                ' Setting Text to an empty string is how the numeric control is cleared here,
                ' unlike FnClearDataset, which stores 0.
                TTNChkOrder.Text = ""
                CBOOperation.ClearSelection()
                HDN_HDU_PK_ID.Value = ""
                HDN_URL.Value = ""
                HdnDynTlBrChange.Value = ""
                HDNDisableAll.Value = ""

            Catch ex As Exception
                Throw ex
            End Try
        End Function
#End Region

#Region "FnClearKeyCtls"

        Function FnClearParentFrmKeyCtls()

            Try
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Clears only the CallerType and CallerTypeId pairs, the same controls that
        ''' FnEnableKeyCtls and FnFocusToFirstKCtl work on.
        ''' </summary>
        Function FnClearKeyCtls()
            Try
                DCBOCallerType.Text = ""
                CBOCallerType.ClearSelection()
                DTXTCallerTypeId.Text = ""
                TXTCallerTypeId.Text = ""
            Catch ex As Exception
                Throw ex
            End Try
        End Function
#End Region

#Region "FnFocusToFirstCtl"
        ''' <summary>
        ''' Focus moves to TXTBruleId only while it is enabled, so after FnEnableCtls(False) this
        ''' call leaves focus unchanged.
        ''' </summary>
        Function FnFocusToFirstCtl()
            Try
                If IsChildPage Then
                    If TXTBruleId.Enabled Then SetFocus("TXTBruleId")
                Else
                    If TXTBruleId.Enabled Then SetFocus("TXTBruleId")
                End If
            Catch ex As Exception
                Throw ex
            End Try
        End Function
#End Region

#Region "FnEnableCtls"

        Function FnEnableParentFrmCtls(ByVal Enabled As Boolean)

            Try
            Catch ex As Exception
                Throw ex
            End Try
        End Function
        ''' <summary>
        ''' Switches the non-key input controls and the grid together; FnShowNonKeyFlds passes the
        ''' same flag here and the opposite flag to FnEnableKeyCtls.
        ''' </summary>
        Function FnEnableCtls(ByVal Enabled As Boolean)
            Try
                GRDGRDBRDetails.Enabled = Enabled
                ' The add button is an HTML control, which exposes Disabled rather than Enabled,
                ' so the flag is inverted.
                btnAddToGRDGRDBRDetails.Disabled = Not Enabled
                TXTBruleId.Enabled = Enabled
                TXTSuccessAction.Enabled = Enabled
                TXTFailureAction.Enabled = Enabled
                TTNChkOrder.Enabled = Enabled
                CBOOperation.Enabled = Enabled

            Catch ex As Exception
                Throw ex
            End Try
        End Function

#End Region

#Region "FnEnableBtnCtls"

        Function FnEnableParentFrmBtnCtls(ByVal Enabled As Boolean)

            Try
            Catch ex As Exception
                Throw ex
            End Try
        End Function
        Function FnEnableBtnCtls(ByVal Enabled As Boolean)

            Try
            Catch ex As Exception
                Throw ex
            End Try
        End Function

#End Region
#Region "FnEnableKeyCtls"
        Function FnEnableParentFrmKeyCtls(ByVal Enabled As Boolean)

            Try
            Catch ex As Exception
                Throw ex
            End Try
        End Function
        ''' <summary>
        ''' Only the editable key controls are switched; the D-prefixed CallerType controls are not
        ''' touched here.
        ''' </summary>
        Function FnEnableKeyCtls(ByVal Enabled As Boolean)
            Try
                CBOCallerType.Enabled = Enabled
                TXTCallerTypeId.Enabled = Enabled
            Catch ex As Exception
                Throw ex
            End Try
        End Function

#End Region
#Region "FnEnableSubKeyCtls"
        Function FnEnableParentFrmSubKeyCtls(ByVal Enabled As Boolean)
            Try
            Catch ex As Exception
                Throw ex
            End Try
        End Function
        ''' <summary>
        ''' Switches the finder control next to TXTCallerTypeId and swaps its class between "find"
        ''' and "finddisabled" so that its look follows its state.
        ''' </summary>
        Function FnEnableSubKeyCtls(ByVal Enabled As Boolean)
            Try
                TTFTXTCallerTypeId.Disabled = Not Enabled
                ' The old class attribute is removed first so the control ends up with exactly one
                ' of the two class values.
                TTFTXTCallerTypeId.Attributes.Remove("Class")
                If Enabled Then
                    TTFTXTCallerTypeId.Attributes.Add("Class", "find")
                Else
                    TTFTXTCallerTypeId.Attributes.Add("Class", "finddisabled")
                End If
            Catch ex As Exception
                Throw ex
            End Try
        End Function

#End Region

#Region "FnEnableSubCtls"
        Function FnEnableParentFrmSubCtls(ByVal Enabled As Boolean)

            Try
            Catch ex As Exception
                Throw ex
            End Try
        End Function
        ''' <summary>
        ''' Does for the three non-key finder controls what FnEnableSubKeyCtls does for the key
        ''' finder, using the same remove-then-add order for the class attribute.
        ''' </summary>
        Function FnEnableSubCtls(ByVal Enabled As Boolean)
            Try
                TTFTXTBruleId.Disabled = Not Enabled
                TTFTXTSuccessAction.Disabled = Not Enabled
                TTFTXTFailureAction.Disabled = Not Enabled
                TTFTXTBruleId.Attributes.Remove("Class")
                TTFTXTSuccessAction.Attributes.Remove("Class")
                TTFTXTFailureAction.Attributes.Remove("Class")
                If Enabled Then
                    TTFTXTBruleId.Attributes.Add("Class", "find")
                    TTFTXTSuccessAction.Attributes.Add("Class", "find")
                    TTFTXTFailureAction.Attributes.Add("Class", "find")
                Else
                    TTFTXTBruleId.Attributes.Add("Class", "finddisabled")
                    TTFTXTSuccessAction.Attributes.Add("Class", "finddisabled")
                    TTFTXTFailureAction.Attributes.Add("Class", "finddisabled")
                End If
            Catch ex As Exception
                Throw ex
            End Try
        End Function

#End Region
#Region "FnGetOrSetAddDet"
        ''' <summary>
        ''' When SetXml is True, copies the named column of row 0 in the named table into Hdnxml;
        ''' with SetXml False the function does nothing. The table must already have a row 0, as the
        ''' other functions here ensure.
        ''' </summary>
        Function FnGetOrSetAddDet(ByVal CtlName As String, ByVal TableName As String, ByVal SetXml As Boolean)
            Try
                If SetXml Then
                    Hdnxml.Value = dsFlds.Tables(TableName).Rows(0).Item(CtlName)
                End If
            Catch ex As Exception
                Throw ex
            End Try
        End Function
#End Region
#Region "FnClearDataset"
        ''' <summary>
        ''' Resets row 0 of each table to empty values without rebuilding the schema, unlike
        ''' FnInitDataset, which replaces the whole DataSet and leaves DBNull instead.
        ''' </summary>
        Function FnClearDataset()
            Try
                If dsFlds.Tables("FRW_tBRuleLnk").Rows.Count <= 0 Then
                    Dim drFRW_tBRuleLnk As DataRow
                    drFRW_tBRuleLnk = dsFlds.Tables("FRW_tBRuleLnk").NewRow
                    dsFlds.Tables("FRW_tBRuleLnk").Rows.Add(drFRW_tBRuleLnk)
                End If
                With dsFlds.Tables("FRW_tBRuleLnk").Rows(0)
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
                    ' The Double column gets 0, not an empty string, because a Double column
                    ' cannot convert "" and the assignment would throw.
                    .Item("ChkOrder") = 0
                    .Item("Operation") = ""
                End With

                If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                    Dim drTBLCONTROL As DataRow
                    drTBLCONTROL = dsFlds.Tables("TBLCONTROL").NewRow
                    dsFlds.Tables("TBLCONTROL").Rows.Add(drTBLCONTROL)
                End If
                With dsFlds.Tables("TBLCONTROL").Rows(0)
                    .Item("GRDBRDetails_GrdXml") = ""
                    .Item("GRDBRDetails_TotXml") = ""
                    .Item("GRDBRDetails_DelRows") = ""
                    ' The Int32 record count likewise gets 0, so after this call FnRetriveFromDs
                    ' gives the grid a count of 0 and empty XML strings.
                    .Item("GRDBRDetails_GridRecCnt") = 0
                    .Item("OprBrID") = ""
                End With

                If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                    Dim drTBLCONTROLDEF As DataRow
                    drTBLCONTROLDEF = dsFlds.Tables("TBLCONTROLDEF").NewRow
                    dsFlds.Tables("TBLCONTROLDEF").Rows.Add(drTBLCONTROLDEF)
                End If
                With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                    .Item("HDU_PK_ID") = ""
                    .Item("URL") = ""
                    .Item("DynTlBrChange") = ""
                    .Item("DisableAll") = ""
                End With

                If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                    Dim drTBLOMTASK As DataRow
                    drTBLOMTASK = dsFlds.Tables("TBLOMTASK").NewRow
                    dsFlds.Tables("TBLOMTASK").Rows.Add(drTBLOMTASK)
                End If
                ProcClearOMTaskDS(dsFlds)

            Catch ex As Exception
                Throw ex
            End Try
        End Function
#End Region
#Region "FnShowNonKeyFlds"
        ''' <summary>
        ''' Switches the form between key entry and detail entry. With ShwNonKeyflds True, the
        ''' detail controls and their finders are enabled, CBOCallerType, TXTCallerTypeId and their
        ''' finder are disabled, and focus goes to TXTBruleId; with False, everything is reversed
        ''' and focus goes to CBOCallerType.
        ''' </summary>
        Function FnShowNonKeyFlds(ByVal ShwNonKeyflds As Boolean, Optional ByVal IsSetFocus As Boolean = True)
            Try
                ' On a child page the parent-form functions always receive False, whatever the
                ' flag; otherwise they get the same split as this page's own controls.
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

                ' Callers pass IsSetFocus False to change enabled states without moving the
                ' cursor.
                If IsSetFocus Then
                    If ShwNonKeyflds Then
                        FnFocusToFirstCtl()
                    Else
                        FnFocusToFirstKCtl()
                    End If
                End If
            Catch ex As Exception
                Throw ex
            End Try
        End Function
#End Region
#Region "FnFocusToFirstKCtl"
        ''' <summary>
        ''' Puts focus on CBOCallerType only while it is enabled, which is the state
        ''' FnShowNonKeyFlds(False) produces.
        ''' </summary>
        Function FnFocusToFirstKCtl()
            Try
                If IsChildPage Then
                    If CBOCallerType.Enabled Then SetFocus("CBOCallerType")
                Else
                    If CBOCallerType.Enabled Then SetFocus("CBOCallerType")
                End If
            Catch ex As Exception
                Throw ex
            End Try
        End Function
#End Region
#Region "FnExecutevalues"
        ''' <summary>
        ''' Sends the form to objOMan.FnSetToDB and returns the first element of the result array,
        ''' after loading the second element back into dsFlds.
        ''' </summary>
        Function FnExecuteValues()
            Try
                Dim strVal As String()
                ' The dataset must be filled from the controls before serializing; without this
                ' step the XML would carry values from the previous round trip.
                FnAssignToDataset()
                ' Stamps evDateTime with the date formatted by Global_asax.DateFormat, two spaces,
                ' then TimeOfDay's string form, before the message is built, so the stamp travels
                ' in the outgoing XML.
                FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
                ' FuncSetXMLString builds the request from ColnEntVar and dsFlds; blnAllowOverride
                ' is passed through unchanged.
                strVal = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
                ' Element 1 of the reply is XML that FuncGetXMLString parses back into ColnEntVar
                ' and dsFlds, so the controls show server changes only after a later
                ' FnRetriveFromDs.
                objXmlMsg.FuncGetXMLString(strVal(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
                FnExecuteValues = strVal(0)
                ' Runs after the reply has been loaded, so it works on the updated dsFlds.
                FnExecuteTask(False)
            Catch ex As Exception
                Throw ex
            End Try
        End Function
#End Region
#Region "FnPrintvalues"
        ''' <summary>
        ''' Takes the same path as FnExecuteValues, including the FnSetToDB call, and returns
        ''' element 0 of its result.
        ''' </summary>
        Function FnPrintValues()
            Try
                Dim strVal As String()
                FnAssignToDataset()
                FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
                strVal = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
                objXmlMsg.FuncGetXMLString(strVal(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
                FnPrintValues = strVal(0)
                FnExecuteTask(False)
            Catch ex As Exception
                Throw ex
            End Try
        End Function
#End Region
#Region "FnUIEventRtnFuncs"
        ''' <summary>
        ''' Like FnExecuteValues, but calls FnCallFrmUIEvent with the control and event names, so
        ''' the response can depend on which control raised which event.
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
            Catch ex As Exception
                Throw ex
            End Try
        End Function
#End Region
#Region "FnPageInitfuncs"
        ''' <summary>
        ''' Unlike the other three senders, this does not call FnAssignToDataset, so it sends dsFlds
        ''' as it stands, for example the DBNull row left by FnInitDataset.
        ''' </summary>
        Function FnPageInitFuncs() As String
            Try
                Dim strVal As String()
                FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
                ' FnInitPage's reply is loaded back into dsFlds in the same way, which lets page
                ' initialization fill the dataset before the controls are populated from it.
                strVal = objOMan.FnInitPage(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
                objXmlMsg.FuncGetXMLString(strVal(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
                FnPageInitFuncs = strVal(0)
                FnExecuteTask(False)
            Catch ex As Exception
                Throw ex
            End Try
        End Function
#End Region
    End Class
End Namespace
