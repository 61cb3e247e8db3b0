' Moves the entry form's values between the page controls and the dataset dsFlds, using row 0 of
' six named tables: two operation tables, two settlement tables, TBLCONTROL for grid state and
' hidden fields, and TBLCONTROLDEF. FnAssignToDataset copies controls into the rows and
' FnRetriveFromDs copies the same columns back, so a column added to one must be added to the
' other under the same name. Both create row 0 when a table is empty, so either can run first on a
' fresh dataset, but every table and column named must already exist in dsFlds. FnClearCtls,
' FnClearKeyCtls, FnEnableCtls and FnFocusToFirstCtl reset, lock and focus the same controls.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web
Imports TTDataAccess.GenToolSQL
Imports TTDataAccess.GenTool

Imports OMTasks

Namespace WELNONO
Partial Class UL_BusinessOperationsEntity_Add
    Inherits System.Web.UI.Page

#Region "Form Level Changes"
    ''' <summary>
    ''' Declared without a return type, so it returns Object and, having no Return, always gives
    ''' Nothing; callers should rely only on its side effect on dsFlds.
    ''' </summary>
    Function FnAssignToDataset()
        Try
            With dsFlds
                ' DataRowCollection indexing throws when the table is empty, so a blank row is
                ' appended first to make Rows(0) below valid; existing rows are overwritten, never
                ' added to.
                If .Tables("SAM_tBusnsOprtnMst").Rows.Count <= 0 Then
                    Dim NewRow As DataRow = .Tables("SAM_tBusnsOprtnMst").NewRow()
                    .Tables("SAM_tBusnsOprtnMst").Rows.Add(NewRow)
                End If
                With .Tables("SAM_tBusnsOprtnMst").Rows(0)
                    ' Every text value is stored as a string, so an empty text box writes an empty
                    ' string rather than DBNull, and the target column must accept that string
                    ' form.
                    .Item("OprtnId") = TXTOprtnId.Text.ToString
                    .Item("DPrdID") = DTXTPrdID.Text.ToString
                    .Item("PrdID") = TXTPrdID.Text.ToString
                    .Item("OprtnName") = TXTOprtnName.Text.ToString
                    .Item("DOprtnTypeID") = DTXTOprtnTypeID.Text.ToString
                    .Item("OprtnTypeID") = TXTOprtnTypeID.Text.ToString
                    ' FnRetriveFromDs reads DTXTOprtnTypeID from DOprtnTypeID and then again from
                    ' OprtnType, so this column decides what the label shows after a reload.
                    .Item("OprtnType") = DTXTOprtnTypeID.Text.ToString  '''''''''''''' saved in table for label fetching
                End With
                If .Tables("TBLCONTROL").Rows.Count <= 0 Then
                    Dim NewRow As DataRow = .Tables("TBLCONTROL").NewRow()
                    .Tables("TBLCONTROL").Rows.Add(NewRow)
                End If
                ' Each grid is kept as four values, its row XML, totals XML, deleted rows and
                ' record count, so it can be rebuilt after a postback by assigning the same
                ' properties in FnRetriveFromDs.
                With .Tables("TBLCONTROL").Rows(0)
                    .Item("OperationDetails_GrdXml") = GRDOperationDetails.GetGridXml                ''OPRTNDETAILS
                    .Item("OperationDetails_TotXml") = GRDOperationDetails.GetTotXml
                    .Item("OperationDetails_DelRows") = GRDOperationDetails.GetDelRows
                    .Item("OperationDetails_GridRecCnt") = GRDOperationDetails.GetRecCnt
                    ' This OptnID comes from the hidden field, while the OptnID in
                    ' SAM_tBusnsOprtnDetls comes from TXTOptnID; the two are separate columns in
                    ' separate tables and can differ.
                    .Item("OptnID") = HDNOptnID.Value.ToString

                    .Item("SettlementDetails_GrdXml") = GRDSettlementDetails.GetGridXml               ''SETTLEMENTDETAILS
                    .Item("SettlementDetails_TotXml") = GRDSettlementDetails.GetTotXml
                    .Item("SettlementDetails_DelRows") = GRDSettlementDetails.GetDelRows
                    .Item("SettlementDetails_GridRecCnt") = GRDSettlementDetails.GetRecCnt
                    ' Hidden field paired with the settlement grid, in the same way as HDNOptnID
                    ' with the operation grid.
                    .Item("SetlmntID") = HDNSetlmntID.Value.ToString

                    .Item("BrId") = HDNBrId.Value.ToString
                End With

                If .Tables("SAM_tBusnsOprtnDetls").Rows.Count <= 0 Then
                    Dim NewRow As DataRow = .Tables("SAM_tBusnsOprtnDetls").NewRow()
                    .Tables("SAM_tBusnsOprtnDetls").Rows.Add(NewRow)
                End If
                ' Only row 0 holds the single-row detail entry fields; the many detail lines
                ' travel as grid XML in TBLCONTROL instead.
                With .Tables("SAM_tBusnsOprtnDetls").Rows(0)
                    .Item("OptnID") = TXTOptnID.Text.ToString
                    .Item("GLHeadId") = TXTGLHeadId.Text.ToString
                    .Item("GLHeadName") = TXTGLHeadName.Text.ToString
                    ' SelectedItem is Nothing when the list has no items, and then .Value throws
                    ' NullReferenceException, which the Catch below passes on to the caller.
                    .Item("GLHeadIdCD") = CBOGLHeadIdCD.SelectedItem.Value.ToString
                    .Item("SeqNo") = TXTSeqNo.Text.ToString
                    .Item("OptnTypeId") = TXTOptnTypeId.Text.ToString
                    .Item("OptnType") = TXTOptnType.Text.ToString
                    ' Checkbox states go through FnRtnBlnValue here and come back through
                    ' FnSetBlnValue on reload, so the stored form must be one FnSetBlnValue
                    ' accepts as a string.
                    .Item("WaiveAllowed") = FnRtnBlnValue(CHKWaiveAllowed)
                    .Item("Default") = FnRtnBlnValue(CHKDefault)
                    .Item("MainHead") = FnRtnBlnValue(CHKMainHead)

                End With

                If .Tables("SAM_tBusnsSetlmntOptns").Rows.Count <= 0 Then
                    Dim NewRow As DataRow = .Tables("SAM_tBusnsSetlmntOptns").NewRow()
                    .Tables("SAM_tBusnsSetlmntOptns").Rows.Add(NewRow)
                End If
                With .Tables("SAM_tBusnsSetlmntOptns").Rows(0)
                    .Item("SetlmntId") = TXTSetlmntId.Text.ToString
                    .Item("SetlmntName") = TXTSetlmntName.Text.ToString
                    .Item("SNo") = TXTSNo.Text.ToString
                    ' The _SAM_tBusnsSetlmntOptns suffix on columns and controls keeps them apart
                    ' from the same-named GLHead, WaiveAllowed and Default fields of the operation
                    ' detail section.
                    .Item("GLHeadId_SAM_tBusnsSetlmntOptns") = TXTGLHeadId_SAM_tBusnsSetlmntOptns.Text.ToString
                    .Item("GLHeadIdCD_SAM_tBusnsSetlmntOptns") = TXTGLHeadIdCD_SAM_tBusnsSetlmntOptns.Text.ToString
                    .Item("GLHeadGrp") = TXTGLHeadGrp.Text.ToString
                    .Item("IDHId") = TXTIDHId.Text.ToString
                    .Item("VchType") = TXTVchType.Text.ToString
                    .Item("WaiveAllowed_SAM_tBusnsSetlmntOptns") = FnRtnBlnValue(CHKWaiveAllowed_SAM_tBusnsSetlmntOptns)
                    .Item("Default_SAM_tBusnsSetlmntOptns") = FnRtnBlnValue(CHKDefault_SAM_tBusnsSetlmntOptns)
                    .Item("HOApprvYN") = FnRtnBlnValue(CHKHOApprvYN)
                End With

                If .Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                    Dim NewRow As DataRow = .Tables("TBLCONTROLDEF").NewRow()
                    .Tables("TBLCONTROLDEF").Rows.Add(NewRow)
                End If
                With .Tables("TBLCONTROLDEF").Rows(0)
                    ' The hidden HDU_PK_ID value is kept in its own table, separate from
                    ' TBLCONTROL.
                    .Item("HDU_PK_ID") = HDN_HDU_PK_ID.Value.ToString
                End With
                ' TBLOMTASK only gets an empty row here; its contents are left to
                ' ProcClearOMTaskDS, which receives the whole dataset.
                If .Tables("TBLOMTASK").Rows.Count <= 0 Then
                    Dim NewRow As DataRow = .Tables("TBLOMTASK").NewRow()
                    .Tables("TBLOMTASK").Rows.Add(NewRow)
                End If
                ProcClearOMTaskDS(dsFlds) ''' Add this line while adding new web page into the project
            End With
        Catch
            ' A bare Throw rethrows the original exception with its stack trace intact; nothing is
            ' rolled back, so rows filled before the failure keep their new values.
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Inverse of FnAssignToDataset: fills the controls from row 0 of the same tables and columns,
    ''' adding a blank row first to any table that is empty, so on an empty dataset it leaves the
    ''' controls showing whatever FnChkDBNull returns for null columns.
    ''' </summary>
    Function FnRetriveFromDs()
        Try
            ' Status bar texts come from FnRtnColValue rather than from dsFlds, so they are set
            ' even before any table row is checked.
            sbRecStatus.InnerText = FnRtnColValue("evRecStatus")
            sbRecModifiedStatus.InnerText = FnRtnColValue("evRecModifiedStatus")
            sbModifiedBy.InnerText = FnRtnColValue("evModifiedBy")
            sbModifiedDate.InnerText = FnRtnColValue("evModifiedDate")
            With dsFlds
                If .Tables("SAM_tBusnsOprtnMst").Rows.Count <= 0 Then
                    Dim NewRow As DataRow = .Tables("SAM_tBusnsOprtnMst").NewRow()
                    .Tables("SAM_tBusnsOprtnMst").Rows.Add(NewRow)
                End If
                With .Tables("SAM_tBusnsOprtnMst").Rows(0)
                    ' Each column passes through FnChkDBNull with a target type name, so null
                    ' cells from a freshly added blank row reach the controls converted rather
                    ' than as DBNull.
                    TXTOprtnId.Text = FnChkDBNull(.Item("OprtnId"), "String")
                    DTXTPrdID.Text = FnChkDBNull(.Item("DPrdID"), "String")
                    TXTPrdID.Text = FnChkDBNull(.Item("PrdID"), "String")
                    TXTOprtnName.Text = FnChkDBNull(.Item("OprtnName"), "String")
                    DTXTOprtnTypeID.Text = FnChkDBNull(.Item("DOprtnTypeID"), "String")
                    TXTOprtnTypeID.Text = FnChkDBNull(.Item("OprtnTypeID"), "String")
                    ' Overwrites the value just read from DOprtnTypeID; for example DOprtnTypeID
                    ' "A" and OprtnType "B" leave the label showing "B".
                    DTXTOprtnTypeID.Text = FnChkDBNull(.Item("OprtnType"), "String") '''''''''''''' fetched data taken from table for label

                End With
                If .Tables("TBLCONTROL").Rows.Count <= 0 Then
                    Dim NewRow As DataRow = .Tables("TBLCONTROL").NewRow()
                    .Tables("TBLCONTROL").Rows.Add(NewRow)
                End If
                With .Tables("TBLCONTROL").Rows(0)
                    ' Assigning these properties gives the grid back the XML, totals, deleted rows
                    ' and count saved by FnAssignToDataset; only the record count is converted as
                    ' Int32.
                    GRDOperationDetails.GetGridXml = FnChkDBNull(.Item("OperationDetails_GrdXml"), "String") ''OPRTNDETAILS
                    GRDOperationDetails.GetTotXml = FnChkDBNull(.Item("OperationDetails_TotXml"), "String")
                    GRDOperationDetails.GetDelRows = FnChkDBNull(.Item("OperationDetails_DelRows"), "String")
                    GRDOperationDetails.GetRecCnt = FnChkDBNull(.Item("OperationDetails_GridRecCnt"), "Int32")
                    HDNOptnID.Value = FnChkDBNull(.Item("OptnID"), "String")

                    GRDSettlementDetails.GetGridXml = FnChkDBNull(.Item("SettlementDetails_GrdXml"), "String") ''SETTLEMENTDETAILS
                    GRDSettlementDetails.GetTotXml = FnChkDBNull(.Item("SettlementDetails_TotXml"), "String")
                    GRDSettlementDetails.GetDelRows = FnChkDBNull(.Item("SettlementDetails_DelRows"), "String")
                    GRDSettlementDetails.GetRecCnt = FnChkDBNull(.Item("SettlementDetails_GridRecCnt"), "Int32")
                    HDNSetlmntID.Value = FnChkDBNull(.Item("SetlmntID"), "String")

                    HDNBrId.Value = FnChkDBNull(.Item("BrId"), "String")

                End With

                If .Tables("SAM_tBusnsOprtnDetls").Rows.Count <= 0 Then
                    Dim NewRow As DataRow = .Tables("SAM_tBusnsOprtnDetls").NewRow()
                    .Tables("SAM_tBusnsOprtnDetls").Rows.Add(NewRow)
                End If
                With .Tables("SAM_tBusnsOprtnDetls").Rows(0)
                    TXTOptnID.Text = FnChkDBNull(.Item("OptnID"), "String")
                    TXTGLHeadId.Text = FnChkDBNull(.Item("GLHeadId"), "String")
                    TXTGLHeadName.Text = FnChkDBNull(.Item("GLHeadName"), "String")
                    ' Any earlier selection is cleared first, so a stored code not found among the
                    ' items leaves nothing selected instead of a stale choice.
                    CBOGLHeadIdCD.ClearSelection()
                    ' FindByValue returns Nothing when no item carries the stored code, which the
                    ' next line checks before selecting.
                    Dim GLHeadIdCDItem As ListItem = CBOGLHeadIdCD.Items.FindByValue(FnChkDBNull(.Item("GLHeadIdCD"), "String"))
                    If GLHeadIdCDItem IsNot Nothing Then GLHeadIdCDItem.Selected = True
                    TXTSeqNo.Text = FnChkDBNull(.Item("SeqNo"), "String")
                    TXTOptnTypeId.Text = FnChkDBNull(.Item("OptnTypeId"), "String")
                    TXTOptnType.Text = FnChkDBNull(.Item("OptnType"), "String")
                    ' Flags are read as strings and handed to FnSetBlnValue, which sets the
                    ' checkbox from that value.
                    FnSetBlnValue(CHKWaiveAllowed, FnChkDBNull(.Item("WaiveAllowed"), "String"))
                    FnSetBlnValue(CHKDefault, FnChkDBNull(.Item("Default"), "String"))
                    FnSetBlnValue(CHKMainHead, FnChkDBNull(.Item("MainHead"), "String"))

                End With

                If .Tables("SAM_tBusnsSetlmntOptns").Rows.Count <= 0 Then
                    Dim NewRow As DataRow = .Tables("SAM_tBusnsSetlmntOptns").NewRow()
                    .Tables("SAM_tBusnsSetlmntOptns").Rows.Add(NewRow)
                End If
                With .Tables("SAM_tBusnsSetlmntOptns").Rows(0)
                    TXTSetlmntId.Text = FnChkDBNull(.Item("SetlmntId"), "String")
                    TXTSetlmntName.Text = FnChkDBNull(.Item("SetlmntName"), "String")
                    TXTSNo.Text = FnChkDBNull(.Item("SNo"), "String")
                    TXTGLHeadId_SAM_tBusnsSetlmntOptns.Text = FnChkDBNull(.Item("GLHeadId_SAM_tBusnsSetlmntOptns"), "String")
                    TXTGLHeadIdCD_SAM_tBusnsSetlmntOptns.Text = FnChkDBNull(.Item("GLHeadIdCD_SAM_tBusnsSetlmntOptns"), "String")
                    TXTGLHeadGrp.Text = FnChkDBNull(.Item("GLHeadGrp"), "String")
                    TXTIDHId.Text = FnChkDBNull(.Item("IDHId"), "String")
                    TXTVchType.Text = FnChkDBNull(.Item("VchType"), "String")
                    ' Settlement flags use the suffixed columns, matching the suffixed checkboxes
                    ' written in FnAssignToDataset.
                    FnSetBlnValue(CHKWaiveAllowed_SAM_tBusnsSetlmntOptns, FnChkDBNull(.Item("WaiveAllowed_SAM_tBusnsSetlmntOptns"), "String"))
                    FnSetBlnValue(CHKDefault_SAM_tBusnsSetlmntOptns, FnChkDBNull(.Item("Default_SAM_tBusnsSetlmntOptns"), "String"))
                    FnSetBlnValue(CHKHOApprvYN, FnChkDBNull(.Item("HOApprvYN"), "String"))
                End With

                If .Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                    Dim NewRow As DataRow = .Tables("TBLCONTROLDEF").NewRow()
                    .Tables("TBLCONTROLDEF").Rows.Add(NewRow)
                End If
                With .Tables("TBLCONTROLDEF").Rows(0)
                    HDN_HDU_PK_ID.Value = FnChkDBNull(.Item("HDU_PK_ID"), "String")
                End With

                ' A row is ensured before FnGetOMTaskGroup runs, so that call always finds row 0
                ' in TBLOMTASK.
                If .Tables("TBLOMTASK").Rows.Count <= 0 Then
                    Dim NewRow As DataRow = .Tables("TBLOMTASK").NewRow()
                    .Tables("TBLOMTASK").Rows.Add(NewRow)
                End If
                FnGetOMTaskGroup(dsFlds)
            End With
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Parent Form Level Changes"

    ''' <summary>
    ''' Holds only a Try that rethrows, so calling it leaves the page unchanged.
    ''' </summary>
    Function FnClearParentFrmCtls()
        Try
        Catch
            Throw
        End Try
    End Function

#End Region

#Region "Control Level Changes"
    ''' <summary>
    ''' Resets every entry control except the key TXTOprtnId, which only FnClearKeyCtls clears, so
    ''' the form can be emptied while its key stays in place.
    ''' </summary>
    Function FnClearCtls()
        Try
            DTXTPrdID.Text = ""
            TXTPrdID.Text = ""
            TXTOprtnName.Text = ""
            DTXTOprtnTypeID.Text = ""
            TXTOprtnTypeID.Text = ""
            FnSetBlnValue(CHKOprtnType, False)
            ' Grids are reset through ClearGrid, which also empties what GetGridXml and GetRecCnt
            ' return the next time FnAssignToDataset runs.
            GRDOperationDetails.ClearGrid()

            TXTOptnID.Text = ""
            ' Hidden values are reset together with their visible fields so a cleared form does
            ' not carry a stale id into TBLCONTROL.
            HDNOptnID.Value = ""
            TXTGLHeadId.Text = ""
            TXTGLHeadName.Text = ""
            ' ClearSelection leaves no item marked; the list items themselves stay.
            CBOGLHeadIdCD.ClearSelection()
            TXTSeqNo.Text = ""
            TXTOptnTypeId.Text = ""
            TXTOptnType.Text = ""
            FnSetBlnValue(CHKWaiveAllowed, False)
            FnSetBlnValue(CHKDefault, False)
            FnSetBlnValue(CHKMainHead, False)
            GRDSettlementDetails.ClearGrid()

            TXTSetlmntId.Text = ""
            TXTSetlmntName.Text = ""
            TXTSNo.Text = ""
            TXTGLHeadId_SAM_tBusnsSetlmntOptns.Text = ""
            TXTGLHeadIdCD_SAM_tBusnsSetlmntOptns.Text = ""
            TXTGLHeadGrp.Text = ""
            TXTIDHId.Text = ""
            TXTVchType.Text = ""
            FnSetBlnValue(CHKWaiveAllowed_SAM_tBusnsSetlmntOptns, False)
            FnSetBlnValue(CHKDefault_SAM_tBusnsSetlmntOptns, False)
            FnSetBlnValue(CHKHOApprvYN, False)
            HDNSetlmntID.Value = ""
            ' The TBLCONTROLDEF hidden value is cleared too, so the next FnAssignToDataset writes
            ' an empty string for it.
            HDN_HDU_PK_ID.Value = ""
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Parent Form Key Control Level Changes"

    Function FnClearParentFrmKeyCtls()
        Try
        Catch
            Throw
        End Try
    End Function

#End Region

#Region "Key Control Level Changes"

    ''' <summary>
    ''' TXTOprtnId is the only key control, so this is the only field cleared here.
    ''' </summary>
    Function FnClearKeyCtls()
        Try
            TXTOprtnId.Text = ""

        Catch
            Throw
        End Try
    End Function

#End Region

#Region "Control Focus Level Changes"
    ''' <summary>
    ''' Focus goes to TXTPrdID in either branch, and only when it is enabled, so a form locked by
    ''' FnEnableCtls(False) gets no focus call.
    ''' </summary>
    Function FnFocusToFirstCtl()
        Try
            If IsChildPage = True Then
                If TXTPrdID.Enabled = True Then SetFocus("TXTPrdID")
            Else
                If TXTPrdID.Enabled = True Then SetFocus("TXTPrdID")
            End If

        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Disable controls"

#Region "Parent Form Control Level Changes"

    Function FnEnableParentFrmCtls(ByVal Enabled As Boolean)
        Try
        Catch
            Throw
        End Try
    End Function
#End Region
#Region "Control Level Changes"

    ''' <summary>
    ''' Sets Enabled on the entry controls and both grids; TXTOprtnId, the DTXT labels and the
    ''' hidden fields are not listed, so they keep their current state.
    ''' </summary>
    Function FnEnableCtls(ByVal Enabled As Boolean)
        Try
            TXTPrdID.Enabled = Enabled
            TXTOprtnName.Enabled = Enabled
            TXTOprtnTypeID.Enabled = Enabled
            CHKOprtnType.Enabled = Enabled
            GRDOperationDetails.Enabled = Enabled

            TXTOptnID.Enabled = Enabled
            TXTGLHeadId.Enabled = Enabled
            TXTGLHeadName.Enabled = Enabled
            CBOGLHeadIdCD.Enabled = Enabled
            TXTSeqNo.Enabled = Enabled
            TXTOptnTypeId.Enabled = Enabled
            TXTOptnType.Enabled = Enabled
            CHKWaiveAllowed.Enabled = Enabled
            CHKDefault.Enabled = Enabled
            CHKMainHead.Enabled = Enabled
            GRDSettlementDetails.Enabled = Enabled

            TXTSetlmntId.Enabled = Enabled
            TXTSetlmntName.Enabled = Enabled
            TXTSNo.Enabled = Enabled
            TXTGLHeadId_SAM_tBusnsSetlmntOptns.Enabled = Enabled
            TXTGLHeadIdCD_SAM_tBusnsSetlmntOptns.Enabled = Enabled
            TXTGLHeadGrp.Enabled = Enabled
            TXTIDHId.Enabled = Enabled
            TXTVchType.Enabled = Enabled
            CHKWaiveAllowed_SAM_tBusnsSetlmntOptns.Enabled = Enabled
            CHKDefault_SAM_tBusnsSetlmntOptns.Enabled = Enabled
            CHKHOApprvYN.Enabled = Enabled

        Catch
            Throw
        End Try
    End Function
#End Region
#Region "Parent Form Buttons Control Level Changes"

    ''' <summary>
    ''' Holds only a rethrowing Try, so the Enabled argument has no effect.
    ''' </summary>
    Function FnEnableParentFrmBtnCtls(ByVal Enabled As Boolean)
        Try

        Catch
            Throw
        End Try
    End Function

#End Region

#Region "Buttons Control Level Changes"

    ''' <summary>
    ''' Button controls are not toggled; the Enabled argument is ignored.
    ''' </summary>
    Function FnEnableBtnCtls(ByVal Enabled As Boolean)
        Try

        Catch
            Throw
        End Try
    End Function

#End Region

#Region "Parent Form Key Control Level Changes"

    ''' <summary>
    ''' Like the other parent-form hooks, this changes nothing on the page whatever Enabled is.
    ''' </summary>
    Function FnEnableParentFrmKeyCtls(ByVal Enabled As Boolean)
        Try

        Catch
            Throw
        End Try
    End Function
#End Region

#End Region

End Class
End Namespace
