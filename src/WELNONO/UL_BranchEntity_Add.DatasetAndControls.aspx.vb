Namespace WELNONO
Partial Public Class UL_BranchEntity_Add
    Inherits System.Web.UI.Page

#Region "Dataset Initialise"

    ''' <summary>
    ''' Builds the empty DETAIL dataset (the tables FnClearDataset resets), one DBNull row per table.
    ''' </summary>
    Function FnInitDataset()
        Try
            Dim dRow As DataRow
            ' Each function in this file wraps its body in Try/Catch with a bare Throw, which
            ' rethrows the same exception with its stack trace. A failure therefore reaches the
            ' page event that called the function, such as Page_Load, whose handler publishes it
            ' and redirects to the error page.
            dsFlds = New DataSet
            dsFlds.DataSetName = "DETAIL"

            dsFlds.Tables.Add("SAM_tBrMst")
            ' The row is added before the columns exist. Each column added afterwards gives the
            ' existing row DBNull, its default value, and that is how every table ends with one
            ' empty row. For example, once the block below finishes, row 0 of SAM_tBrMst holds 20
            ' DBNull values.
            dRow = dsFlds.Tables("SAM_tBrMst").NewRow()
            dsFlds.Tables("SAM_tBrMst").Rows.Add(dRow)
            With dsFlds.Tables("SAM_tBrMst").Columns
                ' Every column is a string, including the limit, the level and the begin date. The
                ' form's text therefore goes in without conversion, and FnRetriveFromDs reads each
                ' value back through FnChkDBNull with "String". A column renamed here must be
                ' renamed in FnAssignToDataset and FnRetriveFromDs too, because both index row 0
                ' by name.
                .Add("DBrId", System.Type.GetType("System.String"))
                .Add("BrId", System.Type.GetType("System.String"))
                .Add("BrName", System.Type.GetType("System.String"))
                .Add("AlterBrId", System.Type.GetType("System.String"))
                .Add("BrType", System.Type.GetType("System.String"))
                .Add("Category", System.Type.GetType("System.String"))
                .Add("Grade", System.Type.GetType("System.String"))
                .Add("TBAType", System.Type.GetType("System.String"))
                .Add("IsParent", System.Type.GetType("System.String"))
                .Add("HLevel", System.Type.GetType("System.String"))
                .Add("LowLevel", System.Type.GetType("System.String"))
                .Add("BrRefCode", System.Type.GetType("System.String"))
                .Add("BrLimit", System.Type.GetType("System.String"))
                .Add("BrLCy", System.Type.GetType("System.String"))
                .Add("BrMICR", System.Type.GetType("System.String"))
                .Add("StatutoryId", System.Type.GetType("System.String"))
                .Add("BrManager", System.Type.GetType("System.String"))
                .Add("Designation", System.Type.GetType("System.String"))
                .Add("DtofBegin", System.Type.GetType("System.String"))
                .Add("StatFlg", System.Type.GetType("System.String"))
            End With

            ' TBLCONTROL carries the values of HDNOprBrID, HDNIsAddControl and HDNIsReadOnly, so
            ' they travel with the dataset as well as with the form.
            dsFlds.Tables.Add("TBLCONTROL")
            dRow = dsFlds.Tables("TBLCONTROL").NewRow()
            dsFlds.Tables("TBLCONTROL").Rows.Add(dRow)
            With dsFlds.Tables("TBLCONTROL").Columns
                .Add("OprBrID", System.Type.GetType("System.String"))
                .Add("IsAddControl", System.Type.GetType("System.String"))
                .Add("IsReadOnly", System.Type.GetType("System.String"))
            End With

            ' A single ADDRESS column holds the whole text taken from Hdnxml as one string.
            dsFlds.Tables.Add("SAM_tAddDetl")
            dRow = dsFlds.Tables("SAM_tAddDetl").NewRow()
            dsFlds.Tables("SAM_tAddDetl").Rows.Add(dRow)
            With dsFlds.Tables("SAM_tAddDetl").Columns
                .Add("ADDRESS", System.Type.GetType("System.String"))
            End With

            ' TBLCONTROLDEF likewise carries HDN_HDU_PK_ID, HDN_URL, HdnDynTlBrChange and
            ' HDNDisableAll.
            dsFlds.Tables.Add("TBLCONTROLDEF")
            dRow = dsFlds.Tables("TBLCONTROLDEF").NewRow()
            dsFlds.Tables("TBLCONTROLDEF").Rows.Add(dRow)
            With dsFlds.Tables("TBLCONTROLDEF").Columns
                .Add("HDU_PK_ID", System.Type.GetType("System.String"))
                .Add("URL", System.Type.GetType("System.String"))
                .Add("DynTlBrChange", System.Type.GetType("System.String"))
                .Add("DisableAll", System.Type.GetType("System.String"))
            End With

            ' No form field fills TBLOMTASK. FnAssignToDataset passes the dataset to
            ' ProcClearOMTaskDS, and FnRetriveFromDs passes it to FnGetOMTaskGroup.
            dsFlds.Tables.Add("TBLOMTASK")
            dRow = dsFlds.Tables("TBLOMTASK").NewRow()
            dsFlds.Tables("TBLOMTASK").Rows.Add(dRow)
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
            Throw
        End Try
    End Function

#End Region

#Region "Form Level Changes"

    ''' <summary>
    ''' Copies the form into row 0 of each table; the address comes from Hdnxml, where the address
    ''' box keeps it.
    ''' </summary>
    Function FnAssignToDataset()
        Try
            ' The guard makes Rows(0) usable when a table has no row, for example a dataset
            ' restored from session with an empty table. A new row starts with DBNull in each
            ' column until the assignments below overwrite them. The same guard comes before each
            ' table.
            If dsFlds.Tables("SAM_tBrMst").Rows.Count <= 0 Then
                dsFlds.Tables("SAM_tBrMst").Rows.Add(dsFlds.Tables("SAM_tBrMst").NewRow())
            End If
            With dsFlds.Tables("SAM_tBrMst").Rows(0)
                ' Both key boxes are written here: DTXTBrId into DBrId and TXTBrId into BrId.
                .Item("DBrId") = DTXTBrId.Text.ToString()
                .Item("BrId") = TXTBrId.Text.ToString()
                .Item("BrName") = TXTBrName.Text.ToString()
                .Item("AlterBrId") = TXTAlterBrId.Text.ToString()
                ' Lists store SelectedItem.Value, the item's value rather than its shown text. A
                ' DropDownList reports its first item when none was chosen. Each list must hold at
                ' least one item here, because SelectedItem is read without a check.
                .Item("BrType") = CBOBrType.SelectedItem.Value.ToString()
                .Item("Category") = CBOCategory.SelectedItem.Value.ToString()
                .Item("Grade") = CBOGrade.SelectedItem.Value.ToString()
                .Item("TBAType") = CBOTBAType.SelectedItem.Value.ToString()
                .Item("IsParent") = CBOIsParent.SelectedItem.Value.ToString()
                .Item("HLevel") = TXTHLevel.Text.ToString()
                .Item("LowLevel") = CBOLowLevel.SelectedItem.Value.ToString()
                .Item("BrRefCode") = TXTBrRefCode.Text.ToString()
                .Item("BrLimit") = TXTBrLimit.Text.ToString()
                .Item("BrLCy") = CBOBrLCy.SelectedItem.Value.ToString()
                .Item("BrMICR") = TXTBrMICR.Text.ToString()
                .Item("StatutoryId") = TXTStatutoryId.Text.ToString()
                .Item("BrManager") = TXTBrManager.Text.ToString()
                .Item("Designation") = TXTDesignation.Text.ToString()
                ' The begin date is copied as typed, with no parsing or format check at this step.
                .Item("DtofBegin") = TTDDtofBegin.Text.ToString()
                .Item("StatFlg") = CBOStatFlg.SelectedItem.Value.ToString()
            End With

            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                dsFlds.Tables("TBLCONTROL").Rows.Add(dsFlds.Tables("TBLCONTROL").NewRow())
            End If
            With dsFlds.Tables("TBLCONTROL").Rows(0)
                .Item("OprBrID") = HDNOprBrID.Value.ToString()
                .Item("IsAddControl") = HDNIsAddControl.Value.ToString()
                .Item("IsReadOnly") = HDNIsReadOnly.Value.ToString()
            End With

            If dsFlds.Tables("SAM_tAddDetl").Rows.Count <= 0 Then
                dsFlds.Tables("SAM_tAddDetl").Rows.Add(dsFlds.Tables("SAM_tAddDetl").NewRow())
            End If
            With dsFlds.Tables("SAM_tAddDetl").Rows(0)
                ' ADDADDRESS_ServerClick writes this same column from the same hidden field, so
                ' both paths store the same address text.
                .Item("ADDRESS") = Hdnxml.Value.ToString()
            End With

            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(dsFlds.Tables("TBLCONTROLDEF").NewRow())
            End If
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                .Item("HDU_PK_ID") = HDN_HDU_PK_ID.Value.ToString()
                .Item("URL") = HDN_URL.Value.ToString()
                .Item("DynTlBrChange") = HdnDynTlBrChange.Value.ToString()
                .Item("DisableAll") = HDNDisableAll.Value.ToString()
            End With

            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                dsFlds.Tables("TBLOMTASK").Rows.Add(dsFlds.Tables("TBLOMTASK").NewRow())
            End If
            ' Row 0 of TBLOMTASK exists before ProcClearOMTaskDS receives the dataset, so that
            ' call finds at least one row.
            ProcClearOMTaskDS(dsFlds)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Fills the form and the status bar from row 0 of each table. A list value that is not among
    ''' the items leaves the list on no item.
    ''' </summary>
    Function FnRetriveFromDs()
        Try
            ' The status bar text comes from entity values through FnRtnColValue, not from the
            ' dataset. It is therefore set even when a table below is empty.
            sbRecStatus.InnerText = FnRtnColValue("evRecStatus")
            sbRecModifiedStatus.InnerText = FnRtnColValue("evRecModifiedStatus")
            sbModifiedBy.InnerText = FnRtnColValue("evModifiedBy")
            sbModifiedDate.InnerText = FnRtnColValue("evModifiedDate")

            ' An empty table gets a fresh DBNull row, so the fields below are filled through
            ' FnChkDBNull from DBNull values rather than failing on Rows(0).
            If dsFlds.Tables("SAM_tBrMst").Rows.Count <= 0 Then
                dsFlds.Tables("SAM_tBrMst").Rows.Add(dsFlds.Tables("SAM_tBrMst").NewRow())
            End If
            With dsFlds.Tables("SAM_tBrMst").Rows(0)
                ' This mirrors FnAssignToDataset. A field written there must be read back here
                ' under the same column name, or its value is lost on the next round trip through
                ' the dataset.
                DTXTBrId.Text = FnChkDBNull(.Item("DBrId"), "String")
                TXTBrId.Text = FnChkDBNull(.Item("BrId"), "String")
                TXTBrName.Text = FnChkDBNull(.Item("BrName"), "String")
                TXTAlterBrId.Text = FnChkDBNull(.Item("AlterBrId"), "String")
                ' Lists are set by value through FnSelectListValue, which matches the Value that
                ' FnAssignToDataset stored. Text boxes take the string directly.
                FnSelectListValue(CBOBrType, FnChkDBNull(.Item("BrType"), "String"))
                FnSelectListValue(CBOCategory, FnChkDBNull(.Item("Category"), "String"))
                FnSelectListValue(CBOGrade, FnChkDBNull(.Item("Grade"), "String"))
                FnSelectListValue(CBOTBAType, FnChkDBNull(.Item("TBAType"), "String"))
                FnSelectListValue(CBOIsParent, FnChkDBNull(.Item("IsParent"), "String"))
                TXTHLevel.Text = FnChkDBNull(.Item("HLevel"), "String")
                FnSelectListValue(CBOLowLevel, FnChkDBNull(.Item("LowLevel"), "String"))
                TXTBrRefCode.Text = FnChkDBNull(.Item("BrRefCode"), "String")
                TXTBrLimit.Text = FnChkDBNull(.Item("BrLimit"), "String")
                FnSelectListValue(CBOBrLCy, FnChkDBNull(.Item("BrLCy"), "String"))
                TXTBrMICR.Text = FnChkDBNull(.Item("BrMICR"), "String")
                TXTStatutoryId.Text = FnChkDBNull(.Item("StatutoryId"), "String")
                TXTBrManager.Text = FnChkDBNull(.Item("BrManager"), "String")
                TXTDesignation.Text = FnChkDBNull(.Item("Designation"), "String")
                TTDDtofBegin.Text = FnChkDBNull(.Item("DtofBegin"), "String")
                FnSelectListValue(CBOStatFlg, FnChkDBNull(.Item("StatFlg"), "String"))
            End With

            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                dsFlds.Tables("TBLCONTROL").Rows.Add(dsFlds.Tables("TBLCONTROL").NewRow())
            End If
            With dsFlds.Tables("TBLCONTROL").Rows(0)
                HDNOprBrID.Value = FnChkDBNull(.Item("OprBrID"), "String")
                HDNIsAddControl.Value = FnChkDBNull(.Item("IsAddControl"), "String")
                HDNIsReadOnly.Value = FnChkDBNull(.Item("IsReadOnly"), "String")
            End With

            If dsFlds.Tables("SAM_tAddDetl").Rows.Count <= 0 Then
                dsFlds.Tables("SAM_tAddDetl").Rows.Add(dsFlds.Tables("SAM_tAddDetl").NewRow())
            End If
            With dsFlds.Tables("SAM_tAddDetl").Rows(0)
                ' Hdnxml is refilled so that the address box finds the stored address on the
                ' client.
                Hdnxml.Value = FnChkDBNull(.Item("ADDRESS"), "String")
            End With

            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(dsFlds.Tables("TBLCONTROLDEF").NewRow())
            End If
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                HDN_HDU_PK_ID.Value = FnChkDBNull(.Item("HDU_PK_ID"), "String")
                HDN_URL.Value = FnChkDBNull(.Item("URL"), "String")
                HdnDynTlBrChange.Value = FnChkDBNull(.Item("DynTlBrChange"), "String")
                HDNDisableAll.Value = FnChkDBNull(.Item("DisableAll"), "String")
            End With

            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                dsFlds.Tables("TBLOMTASK").Rows.Add(dsFlds.Tables("TBLOMTASK").NewRow())
            End If
            ' FnAssignToDataset clears the OM task table, while this path reads it through
            ' FnGetOMTaskGroup. btnHidden_ServerClick also calls FnGetOMTaskGroup after a failed
            ' event.
            FnGetOMTaskGroup(dsFlds)
        Catch
            Throw
        End Try
    End Function

    'Selects the item of the given value; ClearSelection first, as a list takes one selected item
    Private Function FnSelectListValue(ByVal ctrlName As System.Web.UI.WebControls.DropDownList, ByVal StrValue As String)
        Dim lstItem As System.Web.UI.WebControls.ListItem
        Try
            ctrlName.ClearSelection()
            ' FindByValue compares against the whole value as given. When no item has that value
            ' it returns Nothing, and the list keeps the cleared selection from the line above.
            lstItem = ctrlName.Items.FindByValue(StrValue)
            If lstItem IsNot Nothing Then lstItem.Selected = True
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
    ''' Clears the non-key fields, the address and the hidden values; the branch id is left for
    ''' FnClearKeyCtls.
    ''' </summary>
    Function FnClearCtls()
        Try
            ' Lists are cleared with ClearSelection rather than emptied. Their items, loaded by
            ' FnFillcombo on the first load, stay in place and only the choice is dropped.
            TXTBrName.Text = ""
            TXTAlterBrId.Text = ""
            CBOBrType.ClearSelection()
            CBOCategory.ClearSelection()
            CBOGrade.ClearSelection()
            CBOTBAType.ClearSelection()
            CBOIsParent.ClearSelection()
            TXTHLevel.Text = ""
            CBOLowLevel.ClearSelection()
            TXTBrRefCode.Text = ""
            TXTBrLimit.Text = ""
            CBOBrLCy.ClearSelection()
            TXTBrMICR.Text = ""
            TXTStatutoryId.Text = ""
            TXTBrManager.Text = ""
            TXTDesignation.Text = ""
            TTDDtofBegin.Text = ""
            CBOStatFlg.ClearSelection()
            TxtGlhead.Text = ""
            ' Emptying Hdnxml also empties the address that FnAssignToDataset copies into
            ' SAM_tAddDetl next.
            Hdnxml.Value = ""
            ' The hidden values that go into TBLCONTROL and TBLCONTROLDEF are cleared too, so a
            ' following FnAssignToDataset stores empty strings for them.
            HDNOprBrID.Value = ""
            HDNIsAddControl.Value = ""
            HDNIsReadOnly.Value = ""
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

    Function FnClearKeyCtls()
        Try
            ' Both key boxes are cleared, although FnEnableKeyCtls toggles only TXTBrId.
            DTXTBrId.Text = ""
            TXTBrId.Text = ""
        Catch
            Throw
        End Try
    End Function

    'Focus goes to the branch name while it is enabled
    Function FnFocusToFirstCtl()
        Try
            ' SetFocus takes the control id. When the box is disabled, no focus is set at all.
            If TXTBrName.Enabled Then SetFocus("TXTBrName")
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
    ''' Enables or disables the non-key fields together; the address button has Disabled instead of
    ''' Enabled.
    ''' </summary>
    Function FnEnableCtls(ByVal Enabled As Boolean)
        Try
            ' One flag drives every field, so the form is either all editable or all locked. The
            ' key box is handled by FnEnableKeyCtls and the finders by FnEnableSubCtls.
            TXTBrName.Enabled = Enabled
            TXTAlterBrId.Enabled = Enabled
            CBOBrType.Enabled = Enabled
            CBOCategory.Enabled = Enabled
            CBOGrade.Enabled = Enabled
            CBOTBAType.Enabled = Enabled
            CBOIsParent.Enabled = Enabled
            TXTHLevel.Enabled = Enabled
            CBOLowLevel.Enabled = Enabled
            TXTBrRefCode.Enabled = Enabled
            TXTBrLimit.Enabled = Enabled
            CBOBrLCy.Enabled = Enabled
            TXTBrMICR.Enabled = Enabled
            TXTStatutoryId.Enabled = Enabled
            TXTBrManager.Enabled = Enabled
            TXTDesignation.Enabled = Enabled
            TTDDtofBegin.Enabled = Enabled
            CBOStatFlg.Enabled = Enabled
            TxtGlhead.Enabled = Enabled
            ' ADDADDRESS exposes Disabled instead of Enabled, so the flag is inverted: Enabled
            ' True gives Disabled False.
            ADDADDRESS.Disabled = Not Enabled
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

    Function FnEnableKeyCtls(ByVal Enabled As Boolean)
        Try
            ' Only TXTBrId is toggled; DTXTBrId keeps whatever state it already has.
            TXTBrId.Enabled = Enabled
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
            ' Disabled and the class are set together, so the finder's look matches whether it can
            ' be used.
            TTFTXTBrId.Disabled = Not Enabled
            ' Removing first means one Class value remains, whichever branch runs.
            TTFTXTBrId.Attributes.Remove("Class")
            If Enabled Then
                TTFTXTBrId.Attributes.Add("Class", "find")
            Else
                TTFTXTBrId.Attributes.Add("Class", "finddisabled")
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

    'The finders of the non-key fields, as in FnEnableSubKeyCtls
    Function FnEnableSubCtls(ByVal Enabled As Boolean)
        Try
            ' Four finders are toggled, those for the branch name, level, manager and designation
            ' boxes. The other fields have no finder toggled here.
            TTFTXTBrName.Disabled = Not Enabled
            TTFTXTHLevel.Disabled = Not Enabled
            TTFTXTBrManager.Disabled = Not Enabled
            TTFTXTDesignation.Disabled = Not Enabled
            TTFTXTBrName.Attributes.Remove("Class")
            TTFTXTHLevel.Attributes.Remove("Class")
            TTFTXTBrManager.Attributes.Remove("Class")
            TTFTXTDesignation.Attributes.Remove("Class")
            If Enabled Then
                TTFTXTBrName.Attributes.Add("Class", "find")
                TTFTXTHLevel.Attributes.Add("Class", "find")
                TTFTXTBrManager.Attributes.Add("Class", "find")
                TTFTXTDesignation.Attributes.Add("Class", "find")
            Else
                TTFTXTBrName.Attributes.Add("Class", "finddisabled")
                TTFTXTHLevel.Attributes.Add("Class", "finddisabled")
                TTFTXTBrManager.Attributes.Add("Class", "finddisabled")
                TTFTXTDesignation.Attributes.Add("Class", "finddisabled")
            End If
        Catch
            Throw
        End Try
    End Function

#End Region

End Class
End Namespace
