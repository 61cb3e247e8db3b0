' Moves the values of a business-rule entry page between its web controls and dsFlds. dsFlds is an
' in-memory DataSet named DETAIL with five single-row tables: the rule header, grid and hidden
' page state, the sub-rule being edited, control definitions, and a task table. FnInitDataset
' builds that schema and has to run before the other methods, because each of them looks its
' tables up by name. FnAssignToDataset copies control values into row 0 of each table and
' FnRetriveFromDs copies them back, so their column lists must stay in step. The remaining methods
' clear, enable or focus controls, and six of them have empty bodies.
Imports System
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Data
Imports TableauUI
Imports TTControlClass
Imports TTUtils
Imports ControlClass
Namespace WELNONO
Partial Public Class UL_FRWBusnsRulesEnt_Add
    Inherits System.Web.UI.Page

#Region "Local_Dataset"

    ''' <summary>
    ''' Replaces dsFlds with a new DataSet on every call, discarding its earlier contents. Each
    ''' table gets one empty row before its columns are added. DataTable allows this, and the row
    ''' then holds DBNull in every later column, so Rows(0) already exists for the assign and
    ''' retrieve methods. Declared without a return type, it returns Object; with no Return
    ''' statement it yields Nothing, so callers use it only for its side effects, like every method
    ''' here.
    ''' </summary>
    Function FnInitDataset()
        Try
            Dim dr As DataRow
            Dim dc As DataColumnCollection
            dsFlds = New DataSet
            dsFlds.DataSetName = "DETAIL"
            ' The table names set here are the keys every other method uses. If a lookup names a
            ' table that does not exist, Tables(name) returns Nothing and the next member access
            ' throws.
            dsFlds.Tables.Add("FRW_tBusnsRulesEnt")
            dr = dsFlds.Tables("FRW_tBusnsRulesEnt").NewRow()
            dsFlds.Tables("FRW_tBusnsRulesEnt").Rows.Add(dr)
            dc = dsFlds.Tables("FRW_tBusnsRulesEnt").Columns
            With dc
                .Add("DBRuleId", Type.GetType("System.String"))
                .Add("BRuleId", Type.GetType("System.String"))
                .Add("Description", Type.GetType("System.String"))
                .Add("DSuccessMsgId", Type.GetType("System.String"))
                .Add("SuccessMsgId", Type.GetType("System.String"))
                .Add("SuccessMsgFlds", Type.GetType("System.String"))
                .Add("DFailureMsgId", Type.GetType("System.String"))
                .Add("FailureMsgId", Type.GetType("System.String"))
                .Add("FailureMsgFlds", Type.GetType("System.String"))
            End With

            ' TBLCONTROL holds state that is not a data field: the hidden OprBrID value and the
            ' four values that carry the sub-rule grid's state across a round trip.
            dsFlds.Tables.Add("TBLCONTROL")
            dr = dsFlds.Tables("TBLCONTROL").NewRow()
            dsFlds.Tables("TBLCONTROL").Rows.Add(dr)
            dc = dsFlds.Tables("TBLCONTROL").Columns
            With dc
                .Add("OprBrID", Type.GetType("System.String"))
                .Add("GRDSubRules_GrdXml", Type.GetType("System.String"))
                .Add("GRDSubRules_TotXml", Type.GetType("System.String"))
                .Add("GRDSubRules_DelRows", Type.GetType("System.String"))
                ' This is the only integer column. FnAssignToDataset stores GetRecCnt here and
                ' FnRetriveFromDs reads it back with the "Int32" tag, so the column type and the
                ' tag must agree.
                .Add("GRDSubRules_GridRecCnt", Type.GetType("System.Int32"))
            End With

            ' These columns mirror the sub-rule editing controls one for one, in the order that
            ' FnAssignToDataset and FnRetriveFromDs read and write them.
            dsFlds.Tables.Add("FRW_tBusnsSubRules")
            dr = dsFlds.Tables("FRW_tBusnsSubRules").NewRow()
            dsFlds.Tables("FRW_tBusnsSubRules").Rows.Add(dr)
            dc = dsFlds.Tables("FRW_tBusnsSubRules").Columns
            With dc
                .Add("DSubRuleId", Type.GetType("System.String"))
                .Add("SubRuleId", Type.GetType("System.String"))
                .Add("SPName", Type.GetType("System.String"))
                .Add("oprtr", Type.GetType("System.String"))
                .Add("LoprtndType", Type.GetType("System.String"))
                .Add("LoprtndFldName", Type.GetType("System.String"))
                .Add("LoprtndPath", Type.GetType("System.String"))
                .Add("RoprtndType", Type.GetType("System.String"))
                .Add("RoprtndFldName", Type.GetType("System.String"))
                .Add("RoprtndPath", Type.GetType("System.String"))
                ' The column is Double because FnAssignToDataset stores TTNSeqOrder.NumericValue
                ' here rather than the control's text.
                .Add("SeqOrder", Type.GetType("System.Double"))
                .Add("DataType", Type.GetType("System.String"))
                .Add("LKeyField", Type.GetType("System.String"))
                .Add("LKeyFieldSchema", Type.GetType("System.String"))
                .Add("RKeyField", Type.GetType("System.String"))
                .Add("RKeyFieldSchema", Type.GetType("System.String"))
                .Add("SuccessKeyField", Type.GetType("System.String"))
                .Add("NotOperator", Type.GetType("System.String"))
                .Add("IsPrevWhere", Type.GetType("System.String"))
            End With

            ' TBLCONTROLDEF carries four hidden-field values, which are copied to and from
            ' HDN_HDU_PK_ID, HDN_URL, HdnDynTlBrChange and HDNDisableAll.
            dsFlds.Tables.Add("TBLCONTROLDEF")
            dr = dsFlds.Tables("TBLCONTROLDEF").NewRow()
            dsFlds.Tables("TBLCONTROLDEF").Rows.Add(dr)
            dc = dsFlds.Tables("TBLCONTROLDEF").Columns
            With dc
                .Add("HDU_PK_ID", Type.GetType("System.String"))
                .Add("URL", Type.GetType("System.String"))
                .Add("DynTlBrChange", Type.GetType("System.String"))
                .Add("DisableAll", Type.GetType("System.String"))
            End With

            ' No column of TBLOMTASK is written by name in this file. Its row is only ensured, and
            ' the whole dataset is then passed to ProcClearOMTaskDS or FnGetOMTaskGroup.
            dsFlds.Tables.Add("TBLOMTASK")
            dr = dsFlds.Tables("TBLOMTASK").NewRow()
            dsFlds.Tables("TBLOMTASK").Rows.Add(dr)
            dc = dsFlds.Tables("TBLOMTASK").Columns
            With dc
                .Add("CTLID", Type.GetType("System.String"))
                .Add("ENABLE", Type.GetType("System.String"))
                .Add("VISIBLE", Type.GetType("System.String"))
                .Add("READONLY", Type.GetType("System.String"))
                .Add("ROWHIDE", Type.GetType("System.String"))
                .Add("CLEARCTL", Type.GetType("System.String"))
                .Add("FOCUSTOCTRL", Type.GetType("System.String"))
            End With

        Catch
            ' A bare Throw rethrows the exception with its original stack trace, so errors reach
            ' the caller unchanged. Every method in this file uses the same pattern.
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Copies every editable and hidden control into row 0 of its table, overwriting the earlier
    ''' values; no other row is ever written. Before each block it adds a row if the table is empty.
    ''' Rows.Count is never negative, so &lt;= 0 means zero. This way a table whose rows were
    ''' removed still has Rows(0), instead of raising an IndexOutOfRangeException.
    ''' </summary>
    Function FnAssignToDataset()
        Try
            Dim drLocal As DataRow
            'DSFRW_tBusnsRulesEntGetFIRST Table
            If dsFlds.Tables("FRW_tBusnsRulesEnt").Rows.Count <= 0 Then
                drLocal = dsFlds.Tables("FRW_tBusnsRulesEnt").NewRow()
                dsFlds.Tables("FRW_tBusnsRulesEnt").Rows.Add(drLocal)
            End If
            With dsFlds.Tables("FRW_tBusnsRulesEnt").Rows(0)
                .Item("DBRuleId") = DTXTBRuleId.Text.ToString()
                .Item("BRuleId") = TXTBRuleId.Text.ToString()
                .Item("Description") = TXTDescription.Text.ToString()
                .Item("DSuccessMsgId") = DTXTSuccessMsgId.Text.ToString()
                .Item("SuccessMsgId") = TXTSuccessMsgId.Text.ToString()
                .Item("SuccessMsgFlds") = TXTSuccessMsgFlds.Text.ToString()
                .Item("DFailureMsgId") = DTXTFailureMsgId.Text.ToString()
                .Item("FailureMsgId") = TXTFailureMsgId.Text.ToString()
                .Item("FailureMsgFlds") = TXTFailureMsgFlds.Text.ToString()
            End With
            'DS TBLCONTROLGetFIRST Table
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                drLocal = dsFlds.Tables("TBLCONTROL").NewRow()
                dsFlds.Tables("TBLCONTROL").Rows.Add(drLocal)
            End If
            With dsFlds.Tables("TBLCONTROL").Rows(0)
                .Item("OprBrID") = HDNOprBrID.Value.ToString()
                ' The grid exposes its state as strings through GetGridXml, GetTotXml and
                ' GetDelRows. Storing them here lets FnRetriveFromDs assign them back to the same
                ' properties.
                .Item("GRDSubRules_GrdXml") = GRDGRDSubRules.GetGridXml
                .Item("GRDSubRules_TotXml") = GRDGRDSubRules.GetTotXml
                .Item("GRDSubRules_DelRows") = GRDGRDSubRules.GetDelRows
                .Item("GRDSubRules_GridRecCnt") = GRDGRDSubRules.GetRecCnt
            End With
            'DSFRW_tBusnsSubRulesGetFIRST Table
            If dsFlds.Tables("FRW_tBusnsSubRules").Rows.Count <= 0 Then
                drLocal = dsFlds.Tables("FRW_tBusnsSubRules").NewRow()
                dsFlds.Tables("FRW_tBusnsSubRules").Rows.Add(drLocal)
            End If
            With dsFlds.Tables("FRW_tBusnsSubRules").Rows(0)
                .Item("DSubRuleId") = DTXTSubRuleId.Text.ToString()
                .Item("SubRuleId") = TXTSubRuleId.Text.ToString()
                .Item("SPName") = TXTSPName.Text.ToString()
                ' Stores the selected item's Value rather than its display text, because
                ' FnRetriveFromDs later matches that Value with FindByValue. Each combo must have
                ' a SelectedItem at this point.
                .Item("oprtr") = CBOoprtr.SelectedItem.Value.ToString()
                .Item("LoprtndType") = CBOLoprtndType.SelectedItem.Value.ToString()
                .Item("LoprtndFldName") = TXTLoprtndFldName.Text.ToString()
                .Item("LoprtndPath") = TXTLoprtndPath.Text.ToString()
                .Item("RoprtndType") = CBORoprtndType.SelectedItem.Value.ToString()
                .Item("RoprtndFldName") = TXTRoprtndFldName.Text.ToString()
                .Item("RoprtndPath") = TXTRoprtndPath.Text.ToString()
                ' NumericValue goes into the Double column. On the way back, FnRetriveFromDs
                ' writes the value into the control's Text property instead.
                .Item("SeqOrder") = TTNSeqOrder.NumericValue
                .Item("DataType") = TXTDataType.Text.ToString()
                .Item("LKeyField") = TXTLKeyField.Text.ToString()
                .Item("LKeyFieldSchema") = TXTLKeyFieldSchema.Text.ToString()
                .Item("RKeyField") = TXTRKeyField.Text.ToString()
                .Item("RKeyFieldSchema") = TXTRKeyFieldSchema.Text.ToString()
                .Item("SuccessKeyField") = TXTSuccessKeyField.Text.ToString()
                .Item("NotOperator") = TXTNotOperator.Text.ToString()
                .Item("IsPrevWhere") = TXTIsPrevWhere.Text.ToString()
            End With
            'DS TBLCONTROLDEFGetFIRST Table
            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                drLocal = dsFlds.Tables("TBLCONTROLDEF").NewRow()
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(drLocal)
            End If
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                .Item("HDU_PK_ID") = HDN_HDU_PK_ID.Value.ToString()
                .Item("URL") = HDN_URL.Value.ToString()
                .Item("DynTlBrChange") = HdnDynTlBrChange.Value.ToString()
                .Item("DisableAll") = HDNDisableAll.Value.ToString()
            End With

            ' TBLOMTASK only has its row ensured and takes no control values. ProcClearOMTaskDS is
            ' called last, after the other four tables are filled.
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                drLocal = dsFlds.Tables("TBLOMTASK").NewRow()
                dsFlds.Tables("TBLOMTASK").Rows.Add(drLocal)
            End If
            ProcClearOMTaskDS(dsFlds)

        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Does the reverse of FnAssignToDataset and fills the controls from row 0 of each table. The
    ''' four status labels are set first from FnRtnColValue. Each table block then adds an empty row
    ''' when none exists, so a freshly built or emptied dataset is read through FnChkDBNull rather
    ''' than failing on an index error.
    ''' </summary>
    Function FnRetriveFromDs()
        Try
            Dim drLocal As DataRow
            sbRecStatus.InnerText = FnRtnColValue("evRecStatus")
            sbRecModifiedStatus.InnerText = FnRtnColValue("evRecModifiedStatus")
            sbModifiedBy.InnerText = FnRtnColValue("evModifiedBy")
            sbModifiedDate.InnerText = FnRtnColValue("evModifiedDate")

            'DSFRW_tBusnsRulesEntGetFIRST Table
            If dsFlds.Tables("FRW_tBusnsRulesEnt").Rows.Count <= 0 Then
                drLocal = dsFlds.Tables("FRW_tBusnsRulesEnt").NewRow()
                dsFlds.Tables("FRW_tBusnsRulesEnt").Rows.Add(drLocal)
            End If
            With dsFlds.Tables("FRW_tBusnsRulesEnt").Rows(0)
                ' FnChkDBNull takes a cell and a type tag. Each tag in this method matches the
                ' type that FnInitDataset declared for that column.
                DTXTBRuleId.Text = FnChkDBNull(.Item("DBRuleId"), "String")
                TXTBRuleId.Text = FnChkDBNull(.Item("BRuleId"), "String")
                TXTDescription.Text = FnChkDBNull(.Item("Description"), "String")
                DTXTSuccessMsgId.Text = FnChkDBNull(.Item("DSuccessMsgId"), "String")
                TXTSuccessMsgId.Text = FnChkDBNull(.Item("SuccessMsgId"), "String")
                TXTSuccessMsgFlds.Text = FnChkDBNull(.Item("SuccessMsgFlds"), "String")
                DTXTFailureMsgId.Text = FnChkDBNull(.Item("DFailureMsgId"), "String")
                TXTFailureMsgId.Text = FnChkDBNull(.Item("FailureMsgId"), "String")
                TXTFailureMsgFlds.Text = FnChkDBNull(.Item("FailureMsgFlds"), "String")
            End With
            'DS TBLCONTROLGetFIRST Table
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                drLocal = dsFlds.Tables("TBLCONTROL").NewRow()
                dsFlds.Tables("TBLCONTROL").Rows.Add(drLocal)
            End If
            With dsFlds.Tables("TBLCONTROL").Rows(0)
                HDNOprBrID.Value = FnChkDBNull(.Item("OprBrID"), "String")
                GRDGRDSubRules.GetGridXml = FnChkDBNull(.Item("GRDSubRules_GrdXml"), "String")
                GRDGRDSubRules.GetTotXml = FnChkDBNull(.Item("GRDSubRules_TotXml"), "String")
                GRDGRDSubRules.GetDelRows = FnChkDBNull(.Item("GRDSubRules_DelRows"), "String")
                ' Read with the "Int32" tag to match the column type, then assigned to the grid's
                ' record count.
                GRDGRDSubRules.GetRecCnt = FnChkDBNull(.Item("GRDSubRules_GridRecCnt"), "Int32")
            End With
            'DSFRW_tBusnsSubRulesGetFIRST Table
            If dsFlds.Tables("FRW_tBusnsSubRules").Rows.Count <= 0 Then
                drLocal = dsFlds.Tables("FRW_tBusnsSubRules").NewRow()
                dsFlds.Tables("FRW_tBusnsSubRules").Rows.Add(drLocal)
            End If
            With dsFlds.Tables("FRW_tBusnsSubRules").Rows(0)
                DTXTSubRuleId.Text = FnChkDBNull(.Item("DSubRuleId"), "String")
                TXTSubRuleId.Text = FnChkDBNull(.Item("SubRuleId"), "String")
                TXTSPName.Text = FnChkDBNull(.Item("SPName"), "String")
                ' ClearSelection comes first because setting Selected on one item does not
                ' deselect the others. Without it, a single-select list could end up with two
                ' items marked and fail when it renders.
                CBOoprtr.ClearSelection()
                ' The stored value must equal the Value of one item in the list. If no item
                ' matches, FindByValue returns Nothing, setting Selected throws, and the Catch
                ' rethrows the exception.
                CBOoprtr.Items.FindByValue(FnChkDBNull(.Item("oprtr"), "String")).Selected = True
                CBOLoprtndType.ClearSelection()
                CBOLoprtndType.Items.FindByValue(FnChkDBNull(.Item("LoprtndType"), "String")).Selected = True
                TXTLoprtndFldName.Text = FnChkDBNull(.Item("LoprtndFldName"), "String")
                TXTLoprtndPath.Text = FnChkDBNull(.Item("LoprtndPath"), "String")
                CBORoprtndType.ClearSelection()
                CBORoprtndType.Items.FindByValue(FnChkDBNull(.Item("RoprtndType"), "String")).Selected = True
                TXTRoprtndFldName.Text = FnChkDBNull(.Item("RoprtndFldName"), "String")
                TXTRoprtndPath.Text = FnChkDBNull(.Item("RoprtndPath"), "String")
                ' Read with the "Double" tag and written to Text, whereas FnAssignToDataset reads
                ' NumericValue from the same control.
                TTNSeqOrder.Text = FnChkDBNull(.Item("SeqOrder"), "Double")
                TXTDataType.Text = FnChkDBNull(.Item("DataType"), "String")
                TXTLKeyField.Text = FnChkDBNull(.Item("LKeyField"), "String")
                TXTLKeyFieldSchema.Text = FnChkDBNull(.Item("LKeyFieldSchema"), "String")
                TXTRKeyField.Text = FnChkDBNull(.Item("RKeyField"), "String")
                TXTRKeyFieldSchema.Text = FnChkDBNull(.Item("RKeyFieldSchema"), "String")
                TXTSuccessKeyField.Text = FnChkDBNull(.Item("SuccessKeyField"), "String")
                TXTNotOperator.Text = FnChkDBNull(.Item("NotOperator"), "String")
                TXTIsPrevWhere.Text = FnChkDBNull(.Item("IsPrevWhere"), "String")
            End With
            'DS TBLCONTROLDEFGetFIRST Table
            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                drLocal = dsFlds.Tables("TBLCONTROLDEF").NewRow()
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(drLocal)
            End If
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                HDN_HDU_PK_ID.Value = FnChkDBNull(.Item("HDU_PK_ID"), "String")
                HDN_URL.Value = FnChkDBNull(.Item("URL"), "String")
                HdnDynTlBrChange.Value = FnChkDBNull(.Item("DynTlBrChange"), "String")
                HDNDisableAll.Value = FnChkDBNull(.Item("DisableAll"), "String")
            End With

            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                drLocal = dsFlds.Tables("TBLOMTASK").NewRow()
                dsFlds.Tables("TBLOMTASK").Rows.Add(drLocal)
            End If
            ' Called after the TBLOMTASK row is ensured, so FnGetOMTaskGroup receives a dataset in
            ' which every table has a Rows(0).
            FnGetOMTaskGroup(dsFlds)

        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' The body is empty apart from a Try that rethrows, so calling this method changes nothing.
    ''' </summary>
    Function FnClearParentFrmCtls()
        Try
            'Do Nothing
        Catch
            Throw
        End Try
    End Function


    ''' <summary>
    ''' Blanks the non-key controls. Text boxes become empty strings, combos lose their selection,
    ''' the grid is emptied through ClearGrid, and the four hidden fields that TBLCONTROLDEF stores
    ''' are reset. DTXTBRuleId and TXTBRuleId are cleared by FnClearKeyCtls instead, and neither
    ''' method clears HDNOprBrID. The dataset itself is not changed, so only a later
    ''' FnAssignToDataset copies these blanks into it.
    ''' </summary>
    Function FnClearCtls()
        Try
            TXTDescription.Text = ""
            DTXTSuccessMsgId.Text = ""
            TXTSuccessMsgId.Text = ""
            TXTSuccessMsgFlds.Text = ""
            DTXTFailureMsgId.Text = ""
            TXTFailureMsgId.Text = ""
            TXTFailureMsgFlds.Text = ""
            GRDGRDSubRules.ClearGrid()
            DTXTSubRuleId.Text = ""
            TXTSubRuleId.Text = ""
            TXTSPName.Text = ""
            CBOoprtr.ClearSelection()
            CBOLoprtndType.ClearSelection()
            TXTLoprtndFldName.Text = ""
            TXTLoprtndPath.Text = ""
            CBORoprtndType.ClearSelection()
            TXTRoprtndFldName.Text = ""
            TXTRoprtndPath.Text = ""
            TTNSeqOrder.Text = ""
            TXTDataType.Text = ""
            TXTLKeyField.Text = ""
            TXTLKeyFieldSchema.Text = ""
            TXTRKeyField.Text = ""
            TXTRKeyFieldSchema.Text = ""
            TXTSuccessKeyField.Text = ""
            TXTNotOperator.Text = ""
            TXTIsPrevWhere.Text = ""
            HDN_HDU_PK_ID.Value = ""
            HDN_URL.Value = ""
            HdnDynTlBrChange.Value = ""
            HDNDisableAll.Value = ""
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Empty body: this method clears nothing.
    ''' </summary>
    Function FnClearParentFrmKeyCtls()
        Try
            'Do Nothing
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Clears only the pair of rule-id boxes, which FnAssignToDataset writes to DBRuleId and
    ''' BRuleId.
    ''' </summary>
    Function FnClearKeyCtls()
        Try
            DTXTBRuleId.Text = ""
            TXTBRuleId.Text = ""
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Gives focus to TXTDescription when it is enabled, in both the child-page branch and the
    ''' other branch. When it is disabled, this method moves focus nowhere.
    ''' </summary>
    Function FnFocusToFirstCtl()
        Try
            If IsChildPage Then
                If TXTDescription.Enabled Then SetFocus("TXTDescription")
            Else
                If TXTDescription.Enabled Then SetFocus("TXTDescription")
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Empty body: the Enabled flag is ignored.
    ''' </summary>
    Function FnEnableParentFrmCtls(ByVal Enabled As Boolean)
        Try
            'Do Nothing
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Sets Enabled on the editable data controls from one flag. DTXTBRuleId, TXTBRuleId,
    ''' DTXTSuccessMsgId, DTXTFailureMsgId, DTXTSubRuleId and the hidden fields are not in the list,
    ''' so this method leaves their state as it is.
    ''' </summary>
    Function FnEnableCtls(ByVal Enabled As Boolean)
        Try
            'DSFRW_tBusnsRulesEntGetFIRST Table
            TXTDescription.Enabled = Enabled
            TXTSuccessMsgId.Enabled = Enabled
            TXTSuccessMsgFlds.Enabled = Enabled
            TXTFailureMsgId.Enabled = Enabled
            TXTFailureMsgFlds.Enabled = Enabled
            'DS TBLCONTROLGetFIRST Table
            GRDGRDSubRules.Enabled = Enabled
            ' The add button is an HTML control whose property is Disabled, so the flag is
            ' inverted: Enabled = True sets Disabled = False.
            btnAddToGRDGRDSubRules.Disabled = Not Enabled
            'DSFRW_tBusnsSubRulesGetFIRST Table
            TXTSubRuleId.Enabled = Enabled
            TXTSPName.Enabled = Enabled
            CBOoprtr.Enabled = Enabled
            CBOLoprtndType.Enabled = Enabled
            TXTLoprtndFldName.Enabled = Enabled
            TXTLoprtndPath.Enabled = Enabled
            CBORoprtndType.Enabled = Enabled
            TXTRoprtndFldName.Enabled = Enabled
            TXTRoprtndPath.Enabled = Enabled
            TTNSeqOrder.Enabled = Enabled
            TXTDataType.Enabled = Enabled
            TXTLKeyField.Enabled = Enabled
            TXTLKeyFieldSchema.Enabled = Enabled
            TXTRKeyField.Enabled = Enabled
            TXTRKeyFieldSchema.Enabled = Enabled
            TXTSuccessKeyField.Enabled = Enabled
            TXTNotOperator.Enabled = Enabled
            TXTIsPrevWhere.Enabled = Enabled
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Empty body: the flag has no effect.
    ''' </summary>
    Function FnEnableParentFrmBtnCtls(ByVal Enabled As Boolean)
        Try
            'Do Nothing
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Empty body: no button state is changed.
    ''' </summary>
    Function FnEnableBtnCtls(ByVal Enabled As Boolean)
        Try
            'Do Nothing
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Empty body: the key controls keep their current state.
    ''' </summary>
    Function FnEnableParentFrmKeyCtls(ByVal Enabled As Boolean)
        Try
            'Do Nothing
        Catch
            Throw
        End Try
    End Function


#End Region


End Class
End Namespace
