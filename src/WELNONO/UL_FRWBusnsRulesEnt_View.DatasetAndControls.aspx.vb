' Moves the business-rule entry data between a five-table DataSet held in dsFlds and the page
' controls, and sets which controls are enabled, cleared or focused. FnInitDataset builds the
' tables and the blank rows that the copy methods work on. FnAssignToDataset copies control text,
' hidden-field values and the sub-rules grid state into row 0 of each table. FnRetriveFromDs
' copies them back the other way, so column names in all three methods must stay in step. The
' clear and enable helpers act on the same controls, and key fields are handled apart from the
' rest.
#Region "Imports"
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Math
Imports TrackingTool.TTBaseWeb
Imports TrackingTool.TTBaseBSSrvC
Imports TrackingTool.TTBaseBSFrw
Imports TrackingTool.TTDataAccess
#End Region

Namespace WELNONO
Partial Public Class UL_FRWBusnsRulesEnt_View
    Inherits System.Web.UI.Page

#Region "Dataset Handling"

#Region "Dataset Initialisation"

    ''' <summary>
    ''' Builds a new DataSet in dsFlds, replacing any earlier reference, with five tables that each
    ''' hold one row. Each table gets its blank row before its columns are declared. ADO.NET fills
    ''' columns added later with DBNull in existing rows, so row 0 starts with every field DBNull
    ''' rather than missing. All columns are strings except GRDSubRules_GridRecCnt.
    ''' </summary>
    Public Function FnInitDataset()
        Try
            'Dataset activation
            dsFlds = New DataSet
            ' DataSetName becomes the root element name if the dataset is written out as XML.
            dsFlds.DataSetName = "DETAIL"
            Dim dtFRW_tBusnsRulesEnt As DataTable
            Dim drFRW_tBusnsRulesEnt As DataRow
            ' The table names given here are the lookup keys used by every other method, so
            ' renaming one means changing it in FnAssignToDataset, in FnRetriveFromDs and in any
            ' TableName passed to FnGetOrSetAddDet.
            dsFlds.Tables.Add("FRW_tBusnsRulesEnt")
            drFRW_tBusnsRulesEnt = dsFlds.Tables("FRW_tBusnsRulesEnt").NewRow
            dsFlds.Tables("FRW_tBusnsRulesEnt").Rows.Add(drFRW_tBusnsRulesEnt)
            dtFRW_tBusnsRulesEnt = dsFlds.Tables("FRW_tBusnsRulesEnt")
            With dtFRW_tBusnsRulesEnt.Columns
                .Add("DBRuleId", System.Type.GetType("System.String"))
                .Add("BRuleId", System.Type.GetType("System.String"))
                .Add("Description", System.Type.GetType("System.String"))
                .Add("DSuccessMsgId", System.Type.GetType("System.String"))
                .Add("SuccessMsgId", System.Type.GetType("System.String"))
                .Add("SuccessMsgFlds", System.Type.GetType("System.String"))
                .Add("DFailureMsgId", System.Type.GetType("System.String"))
                .Add("FailureMsgId", System.Type.GetType("System.String"))
                .Add("FailureMsgFlds", System.Type.GetType("System.String"))
            End With

            'Dataset activation
            Dim dtTBLCONTROL As DataTable
            Dim drTBLCONTROL As DataRow
            dsFlds.Tables.Add("TBLCONTROL")
            drTBLCONTROL = dsFlds.Tables("TBLCONTROL").NewRow
            dsFlds.Tables("TBLCONTROL").Rows.Add(drTBLCONTROL)
            dtTBLCONTROL = dsFlds.Tables("TBLCONTROL")
            With dtTBLCONTROL.Columns
                .Add("OprBrID", System.Type.GetType("System.String"))
                .Add("GRDSubRules_GrdXml", System.Type.GetType("System.String"))
                .Add("GRDSubRules_TotXml", System.Type.GetType("System.String"))
                .Add("GRDSubRules_DelRows", System.Type.GetType("System.String"))
                ' This is the only non-string column in the dataset, and it is filled from the
                ' grid's GetRecCnt.
                .Add("GRDSubRules_GridRecCnt", System.Type.GetType("System.Int32"))
            End With

            'Dataset activation
            Dim dtFRW_tBusnsSubRules As DataTable
            Dim drFRW_tBusnsSubRules As DataRow
            dsFlds.Tables.Add("FRW_tBusnsSubRules")
            drFRW_tBusnsSubRules = dsFlds.Tables("FRW_tBusnsSubRules").NewRow
            dsFlds.Tables("FRW_tBusnsSubRules").Rows.Add(drFRW_tBusnsSubRules)
            dtFRW_tBusnsSubRules = dsFlds.Tables("FRW_tBusnsSubRules")
            With dtFRW_tBusnsSubRules.Columns
                .Add("DSubRuleId", System.Type.GetType("System.String"))
                .Add("SubRuleId", System.Type.GetType("System.String"))
                .Add("SPName", System.Type.GetType("System.String"))
                .Add("oprtr", System.Type.GetType("System.String"))
                .Add("LoprtndType", System.Type.GetType("System.String"))
                .Add("LoprtndFldName", System.Type.GetType("System.String"))
                .Add("LoprtndPath", System.Type.GetType("System.String"))
                .Add("RoprtndType", System.Type.GetType("System.String"))
                .Add("RoprtndFldName", System.Type.GetType("System.String"))
                .Add("RoprtndPath", System.Type.GetType("System.String"))
                .Add("SeqOrder", System.Type.GetType("System.String"))
                .Add("DataType", System.Type.GetType("System.String"))
                .Add("LKeyField", System.Type.GetType("System.String"))
                .Add("LKeyFieldSchema", System.Type.GetType("System.String"))
                .Add("RKeyField", System.Type.GetType("System.String"))
                .Add("RKeyFieldSchema", System.Type.GetType("System.String"))
                .Add("SuccessKeyField", System.Type.GetType("System.String"))
                .Add("NotOperator", System.Type.GetType("System.String"))
                .Add("IsPrevWhere", System.Type.GetType("System.String"))
            End With

            'Dataset activation
            Dim dtTBLCONTROLDEF As DataTable
            Dim drTBLCONTROLDEF As DataRow
            dsFlds.Tables.Add("TBLCONTROLDEF")
            drTBLCONTROLDEF = dsFlds.Tables("TBLCONTROLDEF").NewRow
            dsFlds.Tables("TBLCONTROLDEF").Rows.Add(drTBLCONTROLDEF)
            dtTBLCONTROLDEF = dsFlds.Tables("TBLCONTROLDEF")
            With dtTBLCONTROLDEF.Columns
                .Add("HDU_PK_ID", System.Type.GetType("System.String"))
                .Add("URL", System.Type.GetType("System.String"))
                .Add("DynTlBrChange", System.Type.GetType("System.String"))
                .Add("DisableAll", System.Type.GetType("System.String"))
            End With

            'Dataset activation
            Dim dtTBLOMTASK As DataTable
            Dim drTBLOMTASK As DataRow
            ' No named control fills TBLOMTASK in this file; both copy methods only make sure it
            ' has a row and then pass the whole dataset on to another routine.
            dsFlds.Tables.Add("TBLOMTASK")
            drTBLOMTASK = dsFlds.Tables("TBLOMTASK").NewRow
            dsFlds.Tables("TBLOMTASK").Rows.Add(drTBLOMTASK)
            dtTBLOMTASK = dsFlds.Tables("TBLOMTASK")
            With dtTBLOMTASK.Columns
                .Add("CTLID", System.Type.GetType("System.String"))
                .Add("ENABLE", System.Type.GetType("System.String"))
                .Add("VISIBLE", System.Type.GetType("System.String"))
                .Add("READONLY", System.Type.GetType("System.String"))
                .Add("ROWHIDE", System.Type.GetType("System.String"))
                .Add("CLEARCTL", System.Type.GetType("System.String"))
                .Add("FOCUSTOCTRL", System.Type.GetType("System.String"))
            End With


        Catch Exp As Exception
            ' A bare Throw rethrows the caught exception with its original stack trace, so the Try
            ' block adds no handling of its own; every method here uses the same pattern.
            Throw
        End Try
    End Function
#End Region

#Region "Datset to Control Functions"

    'Function to set values to Dataset from Controls

    Public Function FnAssignToDataset()
        ' Copies the current control values into row 0 of each table, overwriting what was there.
        ' The Rows.Count check adds a blank row first if a table has been emptied, so Rows(0)
        ' cannot go out of range. Each value is read with .Text or .Value and ToString.
        Try
            Dim drFRW_tBusnsRulesEnt As DataRow
            If dsFlds.Tables("FRW_tBusnsRulesEnt").Rows.Count <= 0 Then
                drFRW_tBusnsRulesEnt = dsFlds.Tables("FRW_tBusnsRulesEnt").NewRow
                dsFlds.Tables("FRW_tBusnsRulesEnt").Rows.Add(drFRW_tBusnsRulesEnt)
            End If
            With dsFlds.Tables("FRW_tBusnsRulesEnt").Rows(0)
                ' DTXTBRuleId and TXTBRuleId go to separate columns, DBRuleId and BRuleId, and
                ' both are restored by FnRetriveFromDs.
                .Item("DBRuleId") = DTXTBRuleId.Text.ToString
                .Item("BRuleId") = TXTBRuleId.Text.ToString
                .Item("Description") = VLBDescription.Text.ToString
                .Item("DSuccessMsgId") = DVLBSuccessMsgId.Text.ToString
                .Item("SuccessMsgId") = VLBSuccessMsgId.Text.ToString
                .Item("SuccessMsgFlds") = VLBSuccessMsgFlds.Text.ToString
                .Item("DFailureMsgId") = DVLBFailureMsgId.Text.ToString
                .Item("FailureMsgId") = VLBFailureMsgId.Text.ToString
                .Item("FailureMsgFlds") = VLBFailureMsgFlds.Text.ToString

            End With

            ' TBLCONTROL holds page state rather than rule fields: the HDNOprBrID hidden value and
            ' the grid's four accessor values.
            Dim drTBLCONTROL As DataRow
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                drTBLCONTROL = dsFlds.Tables("TBLCONTROL").NewRow
                dsFlds.Tables("TBLCONTROL").Rows.Add(drTBLCONTROL)
            End If
            With dsFlds.Tables("TBLCONTROL").Rows(0)
                .Item("OprBrID") = HDNOprBrID.Value.ToString
                ' The grid's accessors are read here and assigned back in FnRetriveFromDs, so they
                ' act as read-write members. The first three carry strings, and GetRecCnt fills
                ' the Int32 column.
                .Item("GRDSubRules_GrdXml") = GRDGRDSubRules.GetGridXml
                .Item("GRDSubRules_TotXml") = GRDGRDSubRules.GetTotXml
                .Item("GRDSubRules_DelRows") = GRDGRDSubRules.GetDelRows
                .Item("GRDSubRules_GridRecCnt") = GRDGRDSubRules.GetRecCnt

            End With

            Dim drFRW_tBusnsSubRules As DataRow
            If dsFlds.Tables("FRW_tBusnsSubRules").Rows.Count <= 0 Then
                drFRW_tBusnsSubRules = dsFlds.Tables("FRW_tBusnsSubRules").NewRow
                dsFlds.Tables("FRW_tBusnsSubRules").Rows.Add(drFRW_tBusnsSubRules)
            End If
            ' Only row 0 is filled, from the single set of sub-rule controls on the page; the
            ' grid's own state travels separately in TBLCONTROL.
            With dsFlds.Tables("FRW_tBusnsSubRules").Rows(0)
                .Item("DSubRuleId") = DVLBSubRuleId.Text.ToString
                .Item("SubRuleId") = VLBSubRuleId.Text.ToString
                .Item("SPName") = VLBSPName.Text.ToString
                .Item("oprtr") = VLBoprtr.Text.ToString
                .Item("LoprtndType") = VLBLoprtndType.Text.ToString
                .Item("LoprtndFldName") = VLBLoprtndFldName.Text.ToString
                .Item("LoprtndPath") = VLBLoprtndPath.Text.ToString
                .Item("RoprtndType") = VLBRoprtndType.Text.ToString
                .Item("RoprtndFldName") = VLBRoprtndFldName.Text.ToString
                .Item("RoprtndPath") = VLBRoprtndPath.Text.ToString
                .Item("SeqOrder") = VLBSeqOrder.Text.ToString
                .Item("DataType") = VLBDataType.Text.ToString
                .Item("LKeyField") = VLBLKeyField.Text.ToString
                .Item("LKeyFieldSchema") = VLBLKeyFieldSchema.Text.ToString
                .Item("RKeyField") = VLBRKeyField.Text.ToString
                .Item("RKeyFieldSchema") = VLBRKeyFieldSchema.Text.ToString
                .Item("SuccessKeyField") = VLBSuccessKeyField.Text.ToString
                .Item("NotOperator") = VLBNotOperator.Text.ToString
                .Item("IsPrevWhere") = VLBIsPrevWhere.Text.ToString

            End With

            Dim drTBLCONTROLDEF As DataRow
            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                drTBLCONTROLDEF = dsFlds.Tables("TBLCONTROLDEF").NewRow
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(drTBLCONTROLDEF)
            End If
            ' These are the same four hidden fields that FnClearCtls empties and FnRetriveFromDs
            ' restores.
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                .Item("HDU_PK_ID") = HDN_HDU_PK_ID.Value.ToString
                .Item("URL") = HDN_URL.Value.ToString
                .Item("DynTlBrChange") = HdnDynTlBrChange.Value.ToString
                .Item("DisableAll") = HDNDisableAll.Value.ToString
            End With

            ' A row is ensured in TBLOMTASK, but no column is set here; the whole dataset is then
            ' handed to ProcClearOMTaskDS.
            Dim drTBLOMTASK As DataRow
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                drTBLOMTASK = dsFlds.Tables("TBLOMTASK").NewRow
                dsFlds.Tables("TBLOMTASK").Rows.Add(drTBLOMTASK)
            End If

            ProcClearOMTaskDS(dsFlds)


        Catch Exp As Exception
            Throw
        End Try
    End Function


    'Function to set values to Controls from DataSet

    Public Function FnRetriveFromDs()
        ' Runs the reverse of FnAssignToDataset. It fills the status-bar elements first, then sets
        ' each control from row 0 of its table through FnChkDBNull, passing the type name of the
        ' target column. Right after FnInitDataset every field is DBNull, so each control then
        ' receives whatever FnChkDBNull returns for DBNull.
        Try
            ' These four status values come from FnRtnColValue, not from dsFlds, and are set
            ' before any table is read.
            sbRecStatus.InnerText = FnRtnColValue("evRecStatus")
            sbRecModifiedStatus.InnerText = FnRtnColValue("evRecModifiedStatus")
            sbModifiedBy.InnerText = FnRtnColValue("evModifiedBy")
            sbModifiedDate.InnerText = FnRtnColValue("evModifiedDate")
            Dim drFRW_tBusnsRulesEnt As DataRow
            ' Uses the same guard as the write side: a missing row is created blank, so the With
            ' block reads DBNull values instead of failing on Rows(0).
            If dsFlds.Tables("FRW_tBusnsRulesEnt").Rows.Count <= 0 Then
                drFRW_tBusnsRulesEnt = dsFlds.Tables("FRW_tBusnsRulesEnt").NewRow
                dsFlds.Tables("FRW_tBusnsRulesEnt").Rows.Add(drFRW_tBusnsRulesEnt)
            End If
            With dsFlds.Tables("FRW_tBusnsRulesEnt").Rows(0)
                DTXTBRuleId.Text = FnChkDBNull(.Item("DBRuleId"), "String")
                TXTBRuleId.Text = FnChkDBNull(.Item("BRuleId"), "String")
                VLBDescription.Text = FnChkDBNull(.Item("Description"), "String")
                DVLBSuccessMsgId.Text = FnChkDBNull(.Item("DSuccessMsgId"), "String")
                VLBSuccessMsgId.Text = FnChkDBNull(.Item("SuccessMsgId"), "String")
                VLBSuccessMsgFlds.Text = FnChkDBNull(.Item("SuccessMsgFlds"), "String")
                DVLBFailureMsgId.Text = FnChkDBNull(.Item("DFailureMsgId"), "String")
                VLBFailureMsgId.Text = FnChkDBNull(.Item("FailureMsgId"), "String")
                VLBFailureMsgFlds.Text = FnChkDBNull(.Item("FailureMsgFlds"), "String")

            End With

            Dim drTBLCONTROL As DataRow
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                drTBLCONTROL = dsFlds.Tables("TBLCONTROL").NewRow
                dsFlds.Tables("TBLCONTROL").Rows.Add(drTBLCONTROL)
            End If
            With dsFlds.Tables("TBLCONTROL").Rows(0)
                HDNOprBrID.Value = FnChkDBNull(.Item("OprBrID"), "String")
                ' Assigning to the grid's Get members restores the state that FnAssignToDataset
                ' captured from the same members.
                GRDGRDSubRules.GetGridXml = FnChkDBNull(.Item("GRDSubRules_GrdXml"), "String")
                GRDGRDSubRules.GetTotXml = FnChkDBNull(.Item("GRDSubRules_TotXml"), "String")
                GRDGRDSubRules.GetDelRows = FnChkDBNull(.Item("GRDSubRules_DelRows"), "String")
                ' GRDSubRules_GridRecCnt is the Int32 column, so it is the one field checked as
                ' "Int32" instead of "String".
                GRDGRDSubRules.GetRecCnt = FnChkDBNull(.Item("GRDSubRules_GridRecCnt"), "Int32")

            End With

            Dim drFRW_tBusnsSubRules As DataRow
            If dsFlds.Tables("FRW_tBusnsSubRules").Rows.Count <= 0 Then
                drFRW_tBusnsSubRules = dsFlds.Tables("FRW_tBusnsSubRules").NewRow
                dsFlds.Tables("FRW_tBusnsSubRules").Rows.Add(drFRW_tBusnsSubRules)
            End If
            With dsFlds.Tables("FRW_tBusnsSubRules").Rows(0)
                DVLBSubRuleId.Text = FnChkDBNull(.Item("DSubRuleId"), "String")
                VLBSubRuleId.Text = FnChkDBNull(.Item("SubRuleId"), "String")
                VLBSPName.Text = FnChkDBNull(.Item("SPName"), "String")
                VLBoprtr.Text = FnChkDBNull(.Item("oprtr"), "String")
                VLBLoprtndType.Text = FnChkDBNull(.Item("LoprtndType"), "String")
                VLBLoprtndFldName.Text = FnChkDBNull(.Item("LoprtndFldName"), "String")
                VLBLoprtndPath.Text = FnChkDBNull(.Item("LoprtndPath"), "String")
                VLBRoprtndType.Text = FnChkDBNull(.Item("RoprtndType"), "String")
                VLBRoprtndFldName.Text = FnChkDBNull(.Item("RoprtndFldName"), "String")
                VLBRoprtndPath.Text = FnChkDBNull(.Item("RoprtndPath"), "String")
                VLBSeqOrder.Text = FnChkDBNull(.Item("SeqOrder"), "String")
                VLBDataType.Text = FnChkDBNull(.Item("DataType"), "String")
                VLBLKeyField.Text = FnChkDBNull(.Item("LKeyField"), "String")
                VLBLKeyFieldSchema.Text = FnChkDBNull(.Item("LKeyFieldSchema"), "String")
                VLBRKeyField.Text = FnChkDBNull(.Item("RKeyField"), "String")
                VLBRKeyFieldSchema.Text = FnChkDBNull(.Item("RKeyFieldSchema"), "String")
                VLBSuccessKeyField.Text = FnChkDBNull(.Item("SuccessKeyField"), "String")
                VLBNotOperator.Text = FnChkDBNull(.Item("NotOperator"), "String")
                VLBIsPrevWhere.Text = FnChkDBNull(.Item("IsPrevWhere"), "String")

            End With

            Dim drTBLCONTROLDEF As DataRow
            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                drTBLCONTROLDEF = dsFlds.Tables("TBLCONTROLDEF").NewRow
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(drTBLCONTROLDEF)
            End If
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                ' This restores the hidden fields; a change to their names must also be made in
                ' FnAssignToDataset and FnClearCtls.
                HDN_HDU_PK_ID.Value = FnChkDBNull(.Item("HDU_PK_ID"), "String")
                HDN_URL.Value = FnChkDBNull(.Item("URL"), "String")
                HdnDynTlBrChange.Value = FnChkDBNull(.Item("DynTlBrChange"), "String")
                HDNDisableAll.Value = FnChkDBNull(.Item("DisableAll"), "String")

            End With

            ' As on the write side, TBLOMTASK is only given a row here, and the dataset is then
            ' passed to FnGetOMTaskGroup.
            Dim drTBLOMTASK As DataRow
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                drTBLOMTASK = dsFlds.Tables("TBLOMTASK").NewRow
                dsFlds.Tables("TBLOMTASK").Rows.Add(drTBLOMTASK)
            End If
            FnGetOMTaskGroup(dsFlds)

        Catch Exp As Exception
            Throw

        End Try
    End Function
#End Region


#End Region

#Region "Control Access Functions"
    'Function to Clear Parent form fields above the tab level
    Public Function FnClearParentFrmCtls()

        Try

        Catch Exp As Exception
            Throw
        End Try
    End Function

    'Function to Clear controls
    Public Function FnClearCtls()

        ' Empties the non-key entry controls, the sub-rules grid and the four TBLCONTROLDEF hidden
        ' fields. The key text boxes are left to FnClearKeyCtls. HDNOprBrID and Hdnxml are cleared
        ' by neither method, so their values survive a clear.
        Try
            VLBDescription.Text = ""
            DVLBSuccessMsgId.Text = ""
            VLBSuccessMsgId.Text = ""
            VLBSuccessMsgFlds.Text = ""
            DVLBFailureMsgId.Text = ""
            VLBFailureMsgId.Text = ""
            VLBFailureMsgFlds.Text = ""
            ' ClearGrid resets the grid itself, so the next FnAssignToDataset reads the cleared
            ' state through the grid's accessors.
            GRDGRDSubRules.ClearGrid()
            DVLBSubRuleId.Text = ""
            VLBSubRuleId.Text = ""
            VLBSPName.Text = ""
            VLBoprtr.Text = ""
            VLBLoprtndType.Text = ""
            VLBLoprtndFldName.Text = ""
            VLBLoprtndPath.Text = ""
            VLBRoprtndType.Text = ""
            VLBRoprtndFldName.Text = ""
            VLBRoprtndPath.Text = ""
            VLBSeqOrder.Text = ""
            VLBDataType.Text = ""
            VLBLKeyField.Text = ""
            VLBLKeyFieldSchema.Text = ""
            VLBRKeyField.Text = ""
            VLBRKeyFieldSchema.Text = ""
            VLBSuccessKeyField.Text = ""
            VLBNotOperator.Text = ""
            VLBIsPrevWhere.Text = ""

            HDN_HDU_PK_ID.Value = ""
            HDN_URL.Value = ""
            HdnDynTlBrChange.Value = ""
            HDNDisableAll.Value = ""


        Catch Exp As Exception
            Throw
        End Try

    End Function

    'Function to Clear Parent form key fields above the tab level
    Public Function FnClearParentFrmKeyCtls()

        Try

        Catch Exp As Exception
            Throw
        End Try
    End Function

    'Function to clear key fields
    Public Function FnClearKeyCtls()

        Try
            ' Clears both key text boxes, including DTXTBRuleId, which FnEnableKeyCtls never
            ' enables or disables.
            DTXTBRuleId.Text = ""
            TXTBRuleId.Text = ""

        Catch Exp As Exception
            Throw
        End Try

    End Function

    'Function to set focus to first control
    Public Function FnFocusToFirstCtl()
        ' Focuses VLBDescription only when it is enabled. Both IsChildPage branches make the same
        ' call, so the result does not depend on IsChildPage, and a disabled description box
        ' leaves focus unset.
        Try
            If IsChildPage Then
                If VLBDescription.Enabled Then
                    SetFocus("VLBDescription")
                End If
            Else
                If VLBDescription.Enabled Then
                    SetFocus("VLBDescription")
                End If
            End If



        Catch Exp As Exception
            Throw
        End Try

    End Function

    'Function to Enable Parent form fields above the tab level
    Public Function FnEnableParentFrmCtls(ByVal Enabled As Boolean)

        Try


        Catch Exp As Exception
            Throw
        End Try
    End Function

    'Function to enable controls
    Public Function FnEnableCtls(ByVal Enabled As Boolean)

        ' Toggles the editable entry controls together with the grid and its add button.
        ' DVLBSuccessMsgId, DVLBFailureMsgId, DVLBSubRuleId and both key fields are not touched
        ' here.
        Try

            VLBDescription.Enabled = Enabled
            VLBSuccessMsgId.Enabled = Enabled
            VLBSuccessMsgFlds.Enabled = Enabled
            VLBFailureMsgId.Enabled = Enabled
            VLBFailureMsgFlds.Enabled = Enabled
            GRDGRDSubRules.Enabled = Enabled
            ' The add button is an HTML control with Disabled rather than Enabled, so it gets the
            ' negated flag. For example, Enabled = False gives Disabled = True.
            btnAddToGRDGRDSubRules.Disabled = Not Enabled

            VLBSubRuleId.Enabled = Enabled
            VLBSPName.Enabled = Enabled
            VLBoprtr.Enabled = Enabled
            VLBLoprtndType.Enabled = Enabled
            VLBLoprtndFldName.Enabled = Enabled
            VLBLoprtndPath.Enabled = Enabled
            VLBRoprtndType.Enabled = Enabled
            VLBRoprtndFldName.Enabled = Enabled
            VLBRoprtndPath.Enabled = Enabled
            VLBSeqOrder.Enabled = Enabled
            VLBDataType.Enabled = Enabled
            VLBLKeyField.Enabled = Enabled
            VLBLKeyFieldSchema.Enabled = Enabled
            VLBRKeyField.Enabled = Enabled
            VLBRKeyFieldSchema.Enabled = Enabled
            VLBSuccessKeyField.Enabled = Enabled
            VLBNotOperator.Enabled = Enabled
            VLBIsPrevWhere.Enabled = Enabled


        Catch Exp As Exception
            Throw
        End Try

    End Function

    'Function to Enable Parent form main action buttons
    Public Function FnEnableParentFrmBtnCtls(ByVal Enabled As Boolean)

        Try


        Catch Exp As Exception
            Throw
        End Try
    End Function

    'Function to enable main action buttons
    Public Function FnEnableBtnCtls(ByVal Enabled As Boolean)

        Try

        Catch Exp As Exception
            Throw
        End Try

    End Function

    'Function to Enable Parent form key fields above the tab level
    Public Function FnEnableParentFrmKeyCtls(ByVal Enabled As Boolean)

        Try


        Catch Exp As Exception
            Throw
        End Try
    End Function

    'Function to enable key fields
    Public Function FnEnableKeyCtls(ByVal Enabled As Boolean)
        Try
            ' Only TXTBRuleId changes; DTXTBRuleId keeps whatever Enabled state it already had.
            TXTBRuleId.Enabled = Enabled

        Catch Exp As Exception
            Throw
        End Try

    End Function

    'Function to Enable Parent form subfunction key fields above the tab level
    Public Function FnEnableParentFrmSubKeyCtls(ByVal Enabled As Boolean)

        Try


        Catch Exp As Exception
            Throw
        End Try
    End Function

    'Function to enable subfunction key fields
    Public Function FnEnableSubKeyCtls(ByVal Enabled As Boolean)
        Try
            ' Toggles the TTFTXTBRuleId HTML control and switches its CSS class to match. For
            ' example, Enabled = True gives Disabled = False and Class = find, and Enabled = False
            ' gives Disabled = True and Class = finddisabled.
            TTFTXTBRuleId.Disabled = Not Enabled
            ' Removing Class first means only the one class value chosen below is left on the
            ' element, whatever it held before.
            TTFTXTBRuleId.Attributes.Remove("Class")
            If (Enabled) Then
                TTFTXTBRuleId.Attributes.Add("Class", "find")
            Else
                TTFTXTBRuleId.Attributes.Add("Class", "finddisabled")
            End If

        Catch Exp As Exception
            Throw
        End Try

    End Function

    'Function to Enable Parent form subfunction fields above the tab level
    Public Function FnEnableParentFrmSubCtls(ByVal Enabled As Boolean)

        Try


        Catch Exp As Exception
            Throw
        End Try
    End Function

    'Function to enable subfunction fields
    Public Function FnEnableSubCtls(ByVal Enabled As Boolean)
        Try

        Catch Exp As Exception
            Throw
        End Try
    End Function

    'Function to GetorSet values for Hidden control XML
    Public Function FnGetOrSetAddDet(ByVal CtlName As String, ByVal TableName As String, ByVal SetXml As Boolean)
        ' Acts only when SetXml is True, copying the cell named CtlName from row 0 of TableName
        ' into Hdnxml. With False the method reads and writes nothing. CtlName is used as a column
        ' name, so it must match one declared in FnInitDataset, and the table must hold a row. For
        ' example, ("GRDSubRules_GrdXml", "TBLCONTROL", True) copies the stored grid value into
        ' Hdnxml.
        Try
            If SetXml Then
                Hdnxml.Value = dsFlds.Tables(TableName).Rows(0).Item(CtlName)
            End If
        Catch Exp As Exception
            Throw
        End Try
    End Function

#End Region


End Class
End Namespace
