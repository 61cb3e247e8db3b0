' The page keeps its form state in a DataSet, dsFlds, made of one-row tables whose columns mirror
' the page's controls. FnInitDataset builds that schema. FnAssignToDataset copies control values
' into row 0 of each table, and FnRetriveFromDs copies them back into the controls. dsFlds must
' already hold these tables before either copy runs. The clear and enable methods act on separate
' groups: the product key fields, the detail fields with the charge grid, and the find buttons
' beside each group.
#Region "   References"
Imports System.Data
Imports System.Data.SqlClient
Imports TTDataAccess
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
#End Region
Namespace WELNONO
Partial Public Class UL_ChrgBOLnk_Add
    Inherits System.Web.UI.Page

#Region "  Generated Methods & Functions"
    ''' <summary>
    ''' Builds six tables, each holding exactly one row. Each row is added before its table has
    ''' columns; columns added afterwards show up in that existing row as DBNull until something is
    ''' assigned. The other methods read and write only Rows(0).
    ''' </summary>
    Function FnInitDataset() '   Initializing the xml Fields in Dataset
        Try
            dsFlds = New DataSet
            ' When the DataSet is written as XML, its name becomes the root element, and each
            ' table name becomes the element for its row.
            dsFlds.DataSetName = "DETAIL"
            dsFlds.Tables.Add("SAM_tChrgBOLnk")
            Dim dr As DataRow = dsFlds.Tables("SAM_tChrgBOLnk").NewRow()
            dsFlds.Tables("SAM_tChrgBOLnk").Rows.Add(dr)
            With dsFlds.Tables("SAM_tChrgBOLnk").Columns
                ' Every field here is a String, including the two checkbox flags, which are stored
                ' in whatever string form FnRtnBlnValue produces.
                .Add("DPrdID", System.Type.GetType("System.String"))
                .Add("PrdID", System.Type.GetType("System.String"))
                .Add("DPrdChrgID", System.Type.GetType("System.String"))
                .Add("PrdChrgID", System.Type.GetType("System.String"))
                .Add("UIMapID", System.Type.GetType("System.String"))
                .Add("DChrgBOID", System.Type.GetType("System.String"))
                .Add("ChrgBOID", System.Type.GetType("System.String"))
                .Add("AcctID", System.Type.GetType("System.String"))
                .Add("AllowSingleTime", System.Type.GetType("System.String"))
                .Add("IsAdjChrg", System.Type.GetType("System.String"))
                .Add("AppAcctSPName", System.Type.GetType("System.String"))
                .Add("YrsCalcSPName", System.Type.GetType("System.String"))
                .Add("MnsCalcSPName", System.Type.GetType("System.String"))
                .Add("AmtCalcSPName", System.Type.GetType("System.String"))
                .Add("DaysCalcSPName", System.Type.GetType("System.String"))
            End With
            ' Carries page state that is not a database column: the charge grid's XML, totals,
            ' deleted rows and record count, plus the hidden OprBrID value.
            dsFlds.Tables.Add("TBLCONTROL")
            Dim drCntrl As DataRow = dsFlds.Tables("TBLCONTROL").NewRow()
            dsFlds.Tables("TBLCONTROL").Rows.Add(drCntrl)
            With dsFlds.Tables("TBLCONTROL").Columns
                .Add("ChrgDetls_GrdXml", System.Type.GetType("System.String"))
                .Add("ChrgDetls_TotXml", System.Type.GetType("System.String"))
                .Add("ChrgDetls_DelRows", System.Type.GetType("System.String"))
                ' This is the only non-string column; FnRetriveFromDs reads it with the matching
                ' "Int32" type name.
                .Add("ChrgDetls_GridRecCnt", System.Type.GetType("System.Int32"))
                .Add("OprBrID", System.Type.GetType("System.String"))
            End With
            dsFlds.Tables.Add("SAM_tChargeEntity")
            Dim drChrgEntity As DataRow = dsFlds.Tables("SAM_tChargeEntity").NewRow()
            dsFlds.Tables("SAM_tChargeEntity").Rows.Add(drChrgEntity)
            With dsFlds.Tables("SAM_tChargeEntity").Columns
                .Add("DChargeId", System.Type.GetType("System.String"))
                .Add("ChargeId", System.Type.GetType("System.String"))
            End With
            dsFlds.Tables.Add("SAM_tBusnsOprtnUIMapng")
            Dim drUIMpng As DataRow = dsFlds.Tables("SAM_tBusnsOprtnUIMapng").NewRow()
            dsFlds.Tables("SAM_tBusnsOprtnUIMapng").Rows.Add(drUIMpng)
            With dsFlds.Tables("SAM_tBusnsOprtnUIMapng").Columns
                .Add("SetlmntId", System.Type.GetType("System.String"))
            End With
            ' Holds the hidden-field values HDU_PK_ID, URL, DynTlBrChange and DisableAll, so they
            ' survive the same round trip as the visible fields.
            dsFlds.Tables.Add("TBLCONTROLDEF")
            Dim drCtrlDef As DataRow = dsFlds.Tables("TBLCONTROLDEF").NewRow()
            dsFlds.Tables("TBLCONTROLDEF").Rows.Add(drCtrlDef)
            With dsFlds.Tables("TBLCONTROLDEF").Columns
                .Add("HDU_PK_ID", System.Type.GetType("System.String"))
                .Add("URL", System.Type.GetType("System.String"))
                .Add("DynTlBrChange", System.Type.GetType("System.String"))
                .Add("DisableAll", System.Type.GetType("System.String"))
            End With
            ' This table is only given its columns and one row here; the other methods hand the
            ' whole DataSet to ProcClearOMTaskDS and FnGetOMTaskGroup.
            dsFlds.Tables.Add("TBLOMTASK")
            Dim drOMTask As DataRow = dsFlds.Tables("TBLOMTASK").NewRow()
            dsFlds.Tables("TBLOMTASK").Rows.Add(drOMTask)
            With dsFlds.Tables("TBLOMTASK").Columns
                .Add("CTLID", System.Type.GetType("System.String"))
                .Add("ENABLE", System.Type.GetType("System.String"))
                .Add("VISIBLE", System.Type.GetType("System.String"))
                .Add("READONLY", System.Type.GetType("System.String"))
                .Add("ROWHIDE", System.Type.GetType("System.String"))
                .Add("CLEARCTL", System.Type.GetType("System.String"))
                .Add("FOCUSTOCTRL", System.Type.GetType("System.String"))
            End With
        Catch
            ' Every method in this file rethrows unchanged, so the exception and its stack trace
            ' reach the caller.
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Copies controls into the DataSet, one table at a time. A table must exist under its name: if
    ''' FnInitDataset has not run, Tables(name) returns Nothing and Rows fails. If a table exists
    ''' but has no rows, a blank row is added first so that Rows(0) does not throw.
    ''' </summary>
    Function FnAssignToDataset()
        Try
            If dsFlds.Tables("SAM_tChrgBOLnk").Rows.Count <= 0 Then
                Dim dr As DataRow = dsFlds.Tables("SAM_tChrgBOLnk").NewRow()
                dsFlds.Tables("SAM_tChrgBOLnk").Rows.Add(dr)
            End If
            With dsFlds.Tables("SAM_tChrgBOLnk").Rows(0)
                ' The D-prefixed textbox and its plain partner are stored in separate columns and
                ' restored separately.
                .Item("DPrdID") = DTXTPrdID.Text.ToString()
                .Item("PrdID") = TXTPrdID.Text.ToString()
                .Item("DPrdChrgID") = DTXTPrdChrgID.Text.ToString()
                .Item("PrdChrgID") = TXTPrdChrgID.Text.ToString()
                .Item("UIMapID") = HDNUIMapID.Value.ToString()
                .Item("DChrgBOID") = DTXTChrgBOID.Text.ToString()
                .Item("ChrgBOID") = TXTChrgBOID.Text.ToString()
                .Item("AcctID") = TXTAcctID.Text.ToString()
                ' FnSetBlnValue at the matching read reverses this, so both helpers must agree on
                ' the stored text.
                .Item("AllowSingleTime") = FnRtnBlnValue(CHKAllowSingleTime)
                .Item("IsAdjChrg") = FnRtnBlnValue(CHKIsAdjChrg)
                .Item("AppAcctSPName") = TXTAppAcctSPName.Text.ToString()
                .Item("YrsCalcSPName") = TXTYrsCalcSPName.Text.ToString()
                .Item("MnsCalcSPName") = TXTMnsCalcSPName.Text.ToString()
                .Item("AmtCalcSPName") = TXTAmtCalcSPName.Text.ToString()
                .Item("DaysCalcSPName") = TXTDaysCalcSPName.Text.ToString()
            End With
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                Dim drCntrl As DataRow = dsFlds.Tables("TBLCONTROL").NewRow()
                dsFlds.Tables("TBLCONTROL").Rows.Add(drCntrl)
            End If
            With dsFlds.Tables("TBLCONTROL").Rows(0)
                ' The grid's whole state is flattened into strings and a count; FnRetriveFromDs
                ' pushes the same four values back through the grid's properties.
                .Item("ChrgDetls_GrdXml") = GRDChrgDetls.GetGridXml
                .Item("ChrgDetls_TotXml") = GRDChrgDetls.GetTotXml
                .Item("ChrgDetls_DelRows") = GRDChrgDetls.GetDelRows
                ' GetRecCnt goes into the Int32 column defined in FnInitDataset.
                .Item("ChrgDetls_GridRecCnt") = GRDChrgDetls.GetRecCnt
                .Item("OprBrID") = HDNOprBrID.Value.ToString()
            End With
            If dsFlds.Tables("SAM_tChargeEntity").Rows.Count <= 0 Then
                Dim drChrgEntity As DataRow = dsFlds.Tables("SAM_tChargeEntity").NewRow()
                dsFlds.Tables("SAM_tChargeEntity").Rows.Add(drChrgEntity)
            End If
            With dsFlds.Tables("SAM_tChargeEntity").Rows(0)
                .Item("DChargeId") = DTXTChargeId.Text.ToString()
                .Item("ChargeId") = TXTChargeId.Text.ToString()
            End With
            If dsFlds.Tables("SAM_tBusnsOprtnUIMapng").Rows.Count <= 0 Then
                Dim drUIMpng As DataRow = dsFlds.Tables("SAM_tBusnsOprtnUIMapng").NewRow()
                dsFlds.Tables("SAM_tBusnsOprtnUIMapng").Rows.Add(drUIMpng)
            End If
            With dsFlds.Tables("SAM_tBusnsOprtnUIMapng").Rows(0)
                .Item("SetlmntId") = HDNSetlmntId.Value.ToString()
            End With
            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                Dim drCtrlDef As DataRow = dsFlds.Tables("TBLCONTROLDEF").NewRow()
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(drCtrlDef)
            End If
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                .Item("HDU_PK_ID") = HDN_HDU_PK_ID.Value.ToString()
                .Item("URL") = HDN_URL.Value.ToString()
                .Item("DynTlBrChange") = HdnDynTlBrChange.Value.ToString()
                .Item("DisableAll") = HDNDisableAll.Value.ToString()
            End With
            ' TBLOMTASK is not filled from any control. Its row is only guaranteed to exist before
            ' ProcClearOMTaskDS receives the whole DataSet.
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                Dim drOMTask As DataRow = dsFlds.Tables("TBLOMTASK").NewRow()
                dsFlds.Tables("TBLOMTASK").Rows.Add(drOMTask)
            End If
            ProcClearOMTaskDS(dsFlds)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Reverses FnAssignToDataset, going from row 0 of each table into the controls. Each value
    ''' passes through FnChkDBNull with a type name before CType. That matters because a row that
    ''' was only created, for example by the empty-table guard, has DBNull in every column.
    ''' </summary>
    Function FnRetriveFromDs() '   Reading from the DataSet
        Try
            ' The status labels come from FnRtnColValue by name, not from dsFlds, so they are set
            ' before any table is touched.
            sbRecStatus.InnerText = FnRtnColValue("evRecStatus")
            sbRecModifiedStatus.InnerText = FnRtnColValue("evRecModifiedStatus")
            sbModifiedBy.InnerText = FnRtnColValue("evModifiedBy")
            sbModifiedDate.InnerText = FnRtnColValue("evModifiedDate")
            ' If this guard adds a row, every field below is filled from DBNull, and the result
            ' depends on what FnChkDBNull returns for that type name.
            If dsFlds.Tables("SAM_tChrgBOLnk").Rows.Count <= 0 Then
                Dim dr As DataRow = dsFlds.Tables("SAM_tChrgBOLnk").NewRow()
                dsFlds.Tables("SAM_tChrgBOLnk").Rows.Add(dr)
            End If
            With dsFlds.Tables("SAM_tChrgBOLnk").Rows(0)
                DTXTPrdID.Text = CType(FnChkDBNull(.Item("DPrdID"), "String"), String)
                TXTPrdID.Text = CType(FnChkDBNull(.Item("PrdID"), "String"), String)
                DTXTPrdChrgID.Text = CType(FnChkDBNull(.Item("DPrdChrgID"), "String"), String)
                TXTPrdChrgID.Text = CType(FnChkDBNull(.Item("PrdChrgID"), "String"), String)
                HDNUIMapID.Value = CType(FnChkDBNull(.Item("UIMapID"), "String"), String)
                DTXTChrgBOID.Text = CType(FnChkDBNull(.Item("DChrgBOID"), "String"), String)
                TXTChrgBOID.Text = CType(FnChkDBNull(.Item("ChrgBOID"), "String"), String)
                TXTAcctID.Text = CType(FnChkDBNull(.Item("AcctID"), "String"), String)
                ' The checkboxes are set through FnSetBlnValue from the stored string rather than
                ' by direct assignment.
                FnSetBlnValue(CHKAllowSingleTime, CType(FnChkDBNull(.Item("AllowSingleTime"), "String"), String))
                FnSetBlnValue(CHKIsAdjChrg, CType(FnChkDBNull(.Item("IsAdjChrg"), "String"), String))
                TXTAppAcctSPName.Text = CType(FnChkDBNull(.Item("AppAcctSPName"), "String"), String)
                TXTYrsCalcSPName.Text = CType(FnChkDBNull(.Item("YrsCalcSPName"), "String"), String)
                TXTMnsCalcSPName.Text = CType(FnChkDBNull(.Item("MnsCalcSPName"), "String"), String)
                TXTAmtCalcSPName.Text = CType(FnChkDBNull(.Item("AmtCalcSPName"), "String"), String)
                TXTDaysCalcSPName.Text = CType(FnChkDBNull(.Item("DaysCalcSPName"), "String"), String)
            End With
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                Dim drCntrl As DataRow = dsFlds.Tables("TBLCONTROL").NewRow()
                dsFlds.Tables("TBLCONTROL").Rows.Add(drCntrl)
            End If
            With dsFlds.Tables("TBLCONTROL").Rows(0)
                GRDChrgDetls.GetGridXml = CType(FnChkDBNull(.Item("ChrgDetls_GrdXml"), "String"), String)
                GRDChrgDetls.GetTotXml = CType(FnChkDBNull(.Item("ChrgDetls_TotXml"), "String"), String)
                GRDChrgDetls.GetDelRows = CType(FnChkDBNull(.Item("ChrgDetls_DelRows"), "String"), String)
                ' The "Int32" type name and the Integer cast match the column type; a string type
                ' name here would not match that column.
                GRDChrgDetls.GetRecCnt = CType(FnChkDBNull(.Item("ChrgDetls_GridRecCnt"), "Int32"), Integer)
                HDNOprBrID.Value = CType(FnChkDBNull(.Item("OprBrID"), "String"), String)
            End With
            If dsFlds.Tables("SAM_tChargeEntity").Rows.Count <= 0 Then
                Dim drChrgEntity As DataRow = dsFlds.Tables("SAM_tChargeEntity").NewRow()
                dsFlds.Tables("SAM_tChargeEntity").Rows.Add(drChrgEntity)
            End If
            With dsFlds.Tables("SAM_tChargeEntity").Rows(0)
                DTXTChargeId.Text = CType(FnChkDBNull(.Item("DChargeId"), "String"), String)
                TXTChargeId.Text = CType(FnChkDBNull(.Item("ChargeId"), "String"), String)
            End With
            If dsFlds.Tables("SAM_tBusnsOprtnUIMapng").Rows.Count <= 0 Then
                Dim drUIMpng As DataRow = dsFlds.Tables("SAM_tBusnsOprtnUIMapng").NewRow()
                dsFlds.Tables("SAM_tBusnsOprtnUIMapng").Rows.Add(drUIMpng)
            End If
            With dsFlds.Tables("SAM_tBusnsOprtnUIMapng").Rows(0)
                HDNSetlmntId.Value = CType(FnChkDBNull(.Item("SetlmntId"), "String"), String)
            End With
            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                Dim drCtrlDef As DataRow = dsFlds.Tables("TBLCONTROLDEF").NewRow()
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(drCtrlDef)
            End If
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                HDN_HDU_PK_ID.Value = CType(FnChkDBNull(.Item("HDU_PK_ID"), "String"), String)
                HDN_URL.Value = CType(FnChkDBNull(.Item("URL"), "String"), String)
                HdnDynTlBrChange.Value = CType(FnChkDBNull(.Item("DynTlBrChange"), "String"), String)
                HDNDisableAll.Value = CType(FnChkDBNull(.Item("DisableAll"), "String"), String)
            End With
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                Dim drOMTask As DataRow = dsFlds.Tables("TBLOMTASK").NewRow()
                dsFlds.Tables("TBLOMTASK").Rows.Add(drOMTask)
            End If
            ' Called last, after all controls have their values, with the whole DataSet, so it
            ' works on the state just restored.
            FnGetOMTaskGroup(dsFlds)
        Catch
            Throw
        End Try
    End Function

    Function FnClearParentFrmCtls()
        Try
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Resets the detail controls and the grid. It leaves the product key fields, which
    ''' FnClearKeyCtls resets, so the two calls can be made together or apart. The checkboxes get
    ''' the string "False" through the same helper used when reading.
    ''' </summary>
    Function FnClearCtls()
        Try
            ' The grid is emptied through its own method; its XML, totals and deleted rows are not
            ' cleared field by field here.
            GRDChrgDetls.ClearGrid()
            DTXTChargeId.Text = ""
            TXTChargeId.Text = ""
            HDNUIMapID.Value = ""
            DTXTChrgBOID.Text = ""
            TXTChrgBOID.Text = ""
            TXTAcctID.Text = ""
            FnSetBlnValue(CHKAllowSingleTime, "False")
            FnSetBlnValue(CHKIsAdjChrg, "False")
            TXTAppAcctSPName.Text = ""
            TXTYrsCalcSPName.Text = ""
            TXTMnsCalcSPName.Text = ""
            TXTAmtCalcSPName.Text = ""
            HDNOprBrID.Value = ""
            HDNSetlmntId.Value = ""
            TXTDaysCalcSPName.Text = ""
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
    ''' Clears only the key pair (product and product charge), both the D-prefixed and plain
    ''' textboxes, and leaves every detail field as it is.
    ''' </summary>
    Function FnClearKeyCtls()
        Try
            DTXTPrdID.Text = ""
            TXTPrdID.Text = ""
            DTXTPrdChrgID.Text = ""
            TXTPrdChrgID.Text = ""
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Whether or not IsChildPage is set, focus goes to TXTChargeId, and only when it is enabled;
    ''' otherwise no focus is set.
    ''' </summary>
    Function FnFocusToFirstCtl()
        Try
            If IsChildPage Then
                If TXTChargeId.Enabled Then
                    SetFocus("TXTChargeId")
                End If
            Else
                If TXTChargeId.Enabled Then
                    SetFocus("TXTChargeId")
                End If
            End If
        Catch
            Throw
        End Try
    End Function

    Function FnEnableParentFrmCtls(ByVal Enabled As Boolean)
        Try
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Toggles the editable detail controls. The add button is an HTML control, so it takes the
    ''' inverse through Disabled. The key textboxes are toggled by FnEnableKeyCtls, and the
    ''' D-prefixed textboxes are not toggled by any method in this file.
    ''' </summary>
    Function FnEnableCtls(ByVal Enabled As Boolean)
        Try
            GRDChrgDetls.Enabled = Enabled
            btnAddToGRDChrgDetls.Disabled = Not Enabled
            TXTChargeId.Enabled = Enabled
            TXTChrgBOID.Enabled = Enabled
            TXTAcctID.Enabled = Enabled
            CHKAllowSingleTime.Enabled = Enabled
            CHKIsAdjChrg.Enabled = Enabled
            TXTAppAcctSPName.Enabled = Enabled
            TXTYrsCalcSPName.Enabled = Enabled
            TXTMnsCalcSPName.Enabled = Enabled
            TXTAmtCalcSPName.Enabled = Enabled
            TXTDaysCalcSPName.Enabled = Enabled
        Catch
            Throw
        End Try
    End Function

    Function FnEnableParentFrmBtnCtls(ByVal Enabled As Boolean)
        Try
        Catch
            Throw
        End Try
    End Function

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
    ''' Only the two key textboxes are toggled here; this is kept apart from FnEnableCtls, so keys
    ''' and details can be toggled independently.
    ''' </summary>
    Function FnEnableKeyCtls(ByVal Enabled As Boolean)
        Try
            TXTPrdID.Enabled = Enabled
            TXTPrdChrgID.Enabled = Enabled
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

    ''' <summary>
    ''' Turns the find buttons for the two key fields on or off. Each button's Disabled gets the
    ''' inverse of Enabled, and its Class attribute is removed and added again, so exactly one class
    ''' remains: "find" when enabled, "finddisabled" otherwise.
    ''' </summary>
    Function FnEnableSubKeyCtls(ByVal Enabled As Boolean)
        Try
            TTFTXTPrdChrgID.Disabled = Not Enabled
            TTFTXTPrdID.Disabled = Not Enabled
            TTFTXTPrdChrgID.Attributes.Remove("Class")
            TTFTXTPrdID.Attributes.Remove("Class")
            If Enabled Then
                TTFTXTPrdChrgID.Attributes.Add("Class", "find")
                TTFTXTPrdID.Attributes.Add("Class", "find")
            Else
                TTFTXTPrdChrgID.Attributes.Add("Class", "finddisabled")
                TTFTXTPrdID.Attributes.Add("Class", "finddisabled")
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

    ''' <summary>
    ''' Same pattern as FnEnableSubKeyCtls, applied to the find buttons for ChrgBOID and ChargeId.
    ''' </summary>
    Function FnEnableSubCtls(ByVal Enabled As Boolean)
        Try
            TTFTXTChrgBOID.Disabled = Not Enabled
            TTFTXTChargeId.Disabled = Not Enabled
            TTFTXTChrgBOID.Attributes.Remove("Class")
            TTFTXTChargeId.Attributes.Remove("Class")
            If Enabled Then
                TTFTXTChrgBOID.Attributes.Add("Class", "find")
                TTFTXTChargeId.Attributes.Add("Class", "find")
            Else
                TTFTXTChrgBOID.Attributes.Add("Class", "finddisabled")
                TTFTXTChargeId.Attributes.Add("Class", "finddisabled")
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' When SetXml is True, copies one cell from row 0 of the named table into Hdnxml; when it is
    ''' False, nothing happens. CtlName must be a column of TableName and the table must have a row,
    ''' or the lookup throws. No FnChkDBNull step is applied, so a DBNull cell here raises
    ''' InvalidCastException in the string conversion.
    ''' </summary>
    Function FnGetOrSetAddDet(ByVal CtlName As String, ByVal TableName As String, ByVal SetXml As Boolean)
        Try
            If SetXml Then
                ' For example, TableName "TBLCONTROL" with CtlName "ChrgDetls_GrdXml" puts the
                ' grid XML saved by FnAssignToDataset into Hdnxml.
                Hdnxml.Value = dsFlds.Tables(TableName).Rows(0).Item(CtlName)
            End If
        Catch
            Throw
        End Try
    End Function

#End Region

End Class
End Namespace
