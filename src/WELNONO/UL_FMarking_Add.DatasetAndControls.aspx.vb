' Moves one record's worth of form state between the page's controls and an in-memory DataSet
' named DETAIL, held in the page field dsFlds. FnInitDataset builds four tables: DEP_tDupCertDetl
' for the record's fields, TBLCONTROL, TBLCONTROLDEF for hidden page state, and TBLOMTASK with
' per-control settings. Each table holds exactly one row, and every column is a string.
' FnAssignToDataset copies the controls into row 0 of each table, and FnRetriveFromDs copies row 0
' back into the controls, so FnInitDataset must run first. The remaining functions clear, enable
' or focus groups of controls and share no state beyond those controls.
Imports System.Data
Imports System.Math
Imports TTSelector
Namespace WELNONO
Partial Class UL_FMarking_Add
    Inherits System.Web.UI.Page

#Region "Dataset"
    ''' <summary>
    ''' Replaces dsFlds with a fresh DataSet, which drops any values already held. The other
    ''' functions look tables up by name, and DataTableCollection returns Nothing for an unknown
    ''' name, so calling them before this one fails with a NullReferenceException.
    ''' </summary>
    Function FnInitDataset()      'assign dataset table and the fields
        Dim WithRef As DataColumnCollection
        Dim drRow As DataRow
        Try
            dsFlds = New DataSet
            dsFlds.DataSetName = "DETAIL"

            dsFlds.Tables.Add("DEP_tDupCertDetl")
            ' The single row is added before its columns exist. Columns added afterwards give that
            ' existing row DBNull in every field, so a freshly built record reads back as DBNull
            ' until FnAssignToDataset fills it.
            drRow = dsFlds.Tables("DEP_tDupCertDetl").NewRow
            dsFlds.Tables("DEP_tDupCertDetl").Rows.Add(drRow)

            WithRef = dsFlds.Tables("DEP_tDupCertDetl").Columns

            With WithRef
                ' The column names double as the keys used by FnAssignToDataset and
                ' FnRetriveFromDs, so renaming one here means renaming it in both of those
                ' functions too.
                .Add("DBrID", Type.GetType("System.String"))
                .Add("BrID", Type.GetType("System.String"))
                .Add("DPrdID", Type.GetType("System.String"))
                .Add("PrdID", Type.GetType("System.String"))
                .Add("DAcctID", Type.GetType("System.String"))
                .Add("AcctID", Type.GetType("System.String"))
                .Add("CertType", Type.GetType("System.String"))
                .Add("ReceiptNo", Type.GetType("System.String"))
                .Add("EndDate", Type.GetType("System.String"))
                .Add("CBOCertType", Type.GetType("System.String"))
                .Add("CBOTaxReason", Type.GetType("System.String"))
                .Add("CBOAutoMaturity", Type.GetType("System.String"))
                .Add("Autoreneval", Type.GetType("System.String"))
                .Add("Renevaltype", Type.GetType("System.String"))
                .Add("leanmarking", Type.GetType("System.String"))
                .Add("leanmarktype", Type.GetType("System.String"))
                .Add("SubmissionDate", Type.GetType("System.String"))
                .Add("SLAB1AMTFRM", Type.GetType("System.String"))
                .Add("SLAB1AMTTO", Type.GetType("System.String"))
                .Add("SLAB2AMTFRM", Type.GetType("System.String"))
                .Add("SLAB2AMTTO", Type.GetType("System.String"))
                .Add("SLAB1PERCENT", Type.GetType("System.String"))
                .Add("SLAB2PERCENT", Type.GetType("System.String"))
                .Add("TXTPAYTO", Type.GetType("System.String"))
                .Add("TXTCertType", Type.GetType("System.String"))
                .Add("TXTOLD_IFICCODE", Type.GetType("System.String"))
                .Add("TXTOLD_BANKNAME", Type.GetType("System.String"))
                .Add("TXTOLD_BRNAME", Type.GetType("System.String"))
                .Add("TXTOLD_IFSCACCTID", Type.GetType("System.String"))
                .Add("TXTIFSC", Type.GetType("System.String"))
                .Add("TXTBankName", Type.GetType("System.String"))
                .Add("TXTBrName", Type.GetType("System.String"))
                .Add("TXTIFSCAcctID", Type.GetType("System.String"))

            End With
            ' TBLCONTROL carries values that are not record fields: the operating branch taken
            ' from HDNOprBrID, and NewReceiptNo.
            dsFlds.Tables.Add("TBLCONTROL")
            drRow = dsFlds.Tables("TBLCONTROL").NewRow
            dsFlds.Tables("TBLCONTROL").Rows.Add(drRow)

            WithRef = dsFlds.Tables("TBLCONTROL").Columns

            With WithRef
                .Add("NewReceiptNo", Type.GetType("System.String"))
                .Add("OprBrID", Type.GetType("System.String"))
            End With

            ' TBLCONTROLDEF mirrors the four hidden fields HDN_HDU_PK_ID, HDN_URL,
            ' HdnDynTlBrChange and HDNDisableAll, so their values survive a save and reload
            ' through the DataSet.
            dsFlds.Tables.Add("TBLCONTROLDEF")
            drRow = dsFlds.Tables("TBLCONTROLDEF").NewRow
            dsFlds.Tables("TBLCONTROLDEF").Rows.Add(drRow)

            WithRef = dsFlds.Tables("TBLCONTROLDEF").Columns

            With WithRef
                .Add("HDU_PK_ID", Type.GetType("System.String"))
                .Add("URL", Type.GetType("System.String"))
                .Add("DynTlBrChange", Type.GetType("System.String"))    '27/11/07
                .Add("DisableAll", Type.GetType("System.String"))        '15/12/07
            End With

            ' TBLOMTASK gets a column layout of control id plus display flags, but nothing in this
            ' class writes its values. They are left to ProcClearOMTaskDS and FnGetOMTaskGroup.
            dsFlds.Tables.Add("TBLOMTASK")
            drRow = dsFlds.Tables("TBLOMTASK").NewRow
            dsFlds.Tables("TBLOMTASK").Rows.Add(drRow)

            WithRef = dsFlds.Tables("TBLOMTASK").Columns

            With WithRef
                .Add("CTLID", Type.GetType("System.String"))
                .Add("ENABLE", Type.GetType("System.String"))
                .Add("VISIBLE", Type.GetType("System.String"))
                .Add("READONLY", Type.GetType("System.String"))
                .Add("ROWHIDE", Type.GetType("System.String"))
                .Add("CLEARCTL", Type.GetType("System.String"))
                .Add("FOCUSTOCTRL", Type.GetType("System.String"))
            End With

        Catch ex As Exception
            ' A bare Throw rethrows the same exception with its original stack trace, so the Try
            ' block adds no handling of its own.
            Throw
        End Try
    End Function
#End Region

#Region "AssignToDS"
    ''' <summary>
    ''' Each table gets a row only if it has none. Row 0 is then overwritten in place, so repeated
    ''' calls update the one row instead of appending new ones.
    ''' </summary>
    Function FnAssignToDataset()     'Assigning Data from the records to Dataset
        Try
            Dim drDetl, drControl, drControlDef, drOMTask As DataRow
            '''Detail                          
            If dsFlds.Tables("DEP_tDupCertDetl").Rows.Count <= 0 Then                'dataset row add
                drDetl = dsFlds.Tables("DEP_tDupCertDetl").NewRow                    'one time only
                dsFlds.Tables("DEP_tDupCertDetl").Rows.Add(drDetl)
            End If

            ' The Text of a TextBox is already a String, so ToString only passes it through. An
            ' empty box is stored as "", not as DBNull.
            With dsFlds.Tables("DEP_tDupCertDetl").Rows(0)
                .Item("DBrID") = DTXTBrID.Text.ToString()
                .Item("BrID") = TXTBrID.Text.ToString()
                .Item("DPrdID") = DTXTPrdID.Text.ToString()
                .Item("PrdID") = TXTPrdID.Text.ToString()
                .Item("DAcctID") = DTXTAcctID.Text.ToString()
                .Item("AcctID") = TXTAcctID.Text.ToString()
                .Item("CertType") = TXTCertType.Text.ToString()
                .Item("SubmissionDate") = TTDCertIssDt.Text.ToString()
                .Item("EndDate") = TTDEndDt.Text.ToString()
                ' Each list control needs a selected item here. If SelectedItem is Nothing,
                ' reading .Value throws, and the rethrow sends that error on to the caller.
                .Item("CBOCertType") = CBOCertType.SelectedItem.Value.ToString()
                .Item("CBOAutoMaturity") = CBOAutoMaturity.SelectedItem.Value.ToString()
                .Item("Autoreneval") = Autoreneval.SelectedItem.Value.ToString()
                .Item("Renevaltype") = Renevaltype.SelectedItem.Value.ToString()
                .Item("leanmarking") = leanmarking.SelectedItem.Value.ToString()
                .Item("leanmarktype") = leanmarktype.SelectedItem.Value.ToString()
                .Item("CBOTaxReason") = CBOTaxReason.SelectedItem.Value.ToString()
                ' The controls map onto the slab columns like this: SLABAMOUNTFRM, SLABAMOUNTTO
                ' and SLABPERCENTAGE fill the SLAB1 columns, while AMOUNTFRM, AMOUNTTO and
                ' PERCENTAGE fill the SLAB2 columns. FnRetriveFromDs reverses the same mapping.
                .Item("SLAB1AMTFRM") = SLABAMOUNTFRM.Text.ToString()
                .Item("SLAB1AMTTO") = SLABAMOUNTTO.Text.ToString()
                .Item("SLAB1PERCENT") = SLABPERCENTAGE.Text.ToString()
                .Item("SLAB2AMTFRM") = AMOUNTFRM.Text.ToString()
                .Item("SLAB2AMTTO") = AMOUNTTO.Text.ToString()
                .Item("SLAB2PERCENT") = PERCENTAGE.Text.ToString()
                ' TXTOLD_IFICCODE is written to two columns, ReceiptNo here and TXTOLD_IFICCODE
                ' below, so after this call both columns hold the same text.
                .Item("ReceiptNo") = TXTOLD_IFICCODE.Text.ToString()
                .Item("TXTPAYTO") = TXTPAYTO.Text.ToString()
                .Item("TXTCertType") = TXTCertType.Text.ToString()
                .Item("TXTOLD_IFICCODE") = TXTOLD_IFICCODE.Text.ToString()
                .Item("TXTOLD_BANKNAME") = TXTOLD_BANKNAME.Text.ToString()
                .Item("TXTOLD_BRNAME") = TXTOLD_BRNAME.Text.ToString()
                .Item("TXTOLD_IFSCACCTID") = TXTOLD_IFSCACCTID.Text.ToString()
                .Item("TXTIFSC") = TXTIFSC.Text.ToString()
                .Item("TXTBankName") = TXTBankName.Text.ToString()
                .Item("TXTBrName") = TXTBrName.Text.ToString()
                .Item("TXTIFSCAcctID") = TXTIFSCAcctID.Text.ToString()
            End With

            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then     'dataset control row add
                drControl = dsFlds.Tables("TBLCONTROL").NewRow      'one time only
                dsFlds.Tables("TBLCONTROL").Rows.Add(drControl)
            End If

            With dsFlds.Tables("TBLCONTROL").Rows(0)
                ' NewReceiptNo is filled from TXTOLD_BANKNAME, and FnRetriveFromDs never reads it
                ' back. It only travels outward with the DataSet.
                .Item("NewReceiptNo") = TXTOLD_BANKNAME.Text.ToString
                .Item("OprBrID") = HDNOprBrID.Value.ToString()
            End With
            ''Header and Detail Control Info 


            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                drControlDef = dsFlds.Tables("TBLCONTROLDEF").NewRow
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(drControlDef)
            End If

            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                .Item("HDU_PK_ID") = HDN_HDU_PK_ID.Value.ToString()
                .Item("URL") = HDN_URL.Value.ToString()
                .Item("DynTlBrChange") = HdnDynTlBrChange.Value.ToString()              '27/11/07
                .Item("DisableAll") = HDNDisableAll.Value.ToString()          '15/12/07
            End With

            ' The OM task row is made sure to exist before ProcClearOMTaskDS runs on the whole
            ' DataSet.
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                drOMTask = dsFlds.Tables("TBLOMTASK").NewRow
                dsFlds.Tables("TBLOMTASK").Rows.Add(drOMTask)
            End If

            ProcClearOMTaskDS(dsFlds) ' clearing OM task 
        Catch ex As Exception
            Throw
        End Try
    End Function
#End Region

#Region "FnRetriveFromDs()"
    ''' <summary>
    ''' Rebuilds the screen from dsFlds. It runs in the opposite direction to FnAssignToDataset and
    ''' ends by asking FnGetOMTaskGroup to fill the OM task settings.
    ''' </summary>
    Function FnRetriveFromDs()   'Assigning data from dataset to corresponding Form's control          
        Try
            ' The four security-bar labels are filled from FnRtnColValue by key name, not from
            ' dsFlds.
            sbRecStatus.InnerText = FnRtnColValue("evRecStatus") ' assigning security bar values
            sbRecModifiedStatus.InnerText = FnRtnColValue("evRecModifiedStatus")
            sbModifiedBy.InnerText = FnRtnColValue("evModifiedBy")
            sbModifiedDate.InnerText = FnRtnColValue("evModifiedDate")

            Dim drDetl, drControl, drControlDef, drOMTask As DataRow

            'Header
            'retreiving Data in to corresponding control's of Detail tab

            If dsFlds.Tables("DEP_tDupCertDetl").Rows.Count <= 0 Then            'dataset row ,one time add
                ' A missing row is created here, so a DataSet that was never filled still loads.
                ' Its fields come back as DBNull and pass through FnChkDBNull.
                drDetl = dsFlds.Tables("DEP_tDupCertDetl").NewRow
                dsFlds.Tables("DEP_tDupCertDetl").Rows.Add(drDetl)
            End If

            With dsFlds.Tables("DEP_tDupCertDetl").Rows(0)
                ' Every cell is read through FnChkDBNull with "String". Its result is compared
                ' with "" further down, which is how an unset field is recognised.
                DTXTBrID.Text = FnChkDBNull(.Item("DBrID"), "String")
                TXTBrID.Text = FnChkDBNull(.Item("BrID"), "String")
                DTXTPrdID.Text = FnChkDBNull(.Item("DPrdID"), "String")
                TXTPrdID.Text = FnChkDBNull(.Item("PrdID"), "String")
                DTXTAcctID.Text = FnChkDBNull(.Item("DAcctID"), "String")
                TXTAcctID.Text = FnChkDBNull(.Item("AcctID"), "String")

                TXTCertType.Text = FnChkDBNull(.Item("CertType"), "String")
                TTDCertIssDt.Text = FnChkDBNull(.Item("SubmissionDate"), "String")
                TTDEndDt.Text = FnChkDBNull(.Item("EndDate"), "String")


                SLABAMOUNTFRM.Text = FnChkDBNull(.Item("SLAB1AMTFRM"), "String")
                SLABAMOUNTTO.Text = FnChkDBNull(.Item("SLAB1AMTTO"), "String")
                SLABPERCENTAGE.Text = FnChkDBNull(.Item("SLAB1PERCENT"), "String")
                PERCENTAGE.Text = FnChkDBNull(.Item("SLAB2PERCENT"), "String")
                AMOUNTFRM.Text = FnChkDBNull(.Item("SLAB2AMTFRM"), "String")
                AMOUNTTO.Text = FnChkDBNull(.Item("SLAB2AMTTO"), "String")


                ' TXTOLD_IFICCODE is loaded first from ReceiptNo and then again from the
                ' TXTOLD_IFICCODE column further down. The later load wins, and after
                ' FnAssignToDataset both columns hold the same value anyway.
                TXTOLD_IFICCODE.Text = FnChkDBNull(.Item("ReceiptNo"), "String")

                ' Each list is first reset: the selection is cleared, and Text is set to the value
                ' of whatever item SelectedItem then reports. That gives every list a known state
                ' before the stored values are applied below.
                CBOCertType.ClearSelection()
                CBOCertType.Text = CBOCertType.SelectedItem.Value.ToString()
                CBOAutoMaturity.ClearSelection()
                CBOAutoMaturity.Text = CBOAutoMaturity.SelectedItem.Value.ToString()
                CBOTaxReason.ClearSelection()
                CBOTaxReason.Text = CBOTaxReason.SelectedItem.Value.ToString()
                Autoreneval.ClearSelection()
                Autoreneval.Text = Autoreneval.SelectedItem.Value.ToString()
                Renevaltype.ClearSelection()
                Renevaltype.Text = Renevaltype.SelectedItem.Value.ToString()
                leanmarking.ClearSelection()
                leanmarking.Text = leanmarking.SelectedItem.Value.ToString()
                leanmarktype.ClearSelection()
                leanmarktype.Text = leanmarktype.SelectedItem.Value.ToString()

                ' A stored list value is applied only when it is not empty. For example, if
                ' CBOTaxReason was saved as "", the list keeps the value set by the reset above
                ' rather than being set to "".
                If FnChkDBNull(.Item("Autoreneval"), "String") <> "" Then Autoreneval.Text = FnChkDBNull(.Item("Autoreneval"), "String")
                If FnChkDBNull(.Item("Renevaltype"), "String") <> "" Then Renevaltype.Text = FnChkDBNull(.Item("Renevaltype"), "String")
                If FnChkDBNull(.Item("leanmarking"), "String") <> "" Then leanmarking.Text = FnChkDBNull(.Item("leanmarking"), "String")
                If FnChkDBNull(.Item("leanmarktype"), "String") <> "" Then leanmarktype.Text = FnChkDBNull(.Item("leanmarktype"), "String")
                If FnChkDBNull(.Item("CBOCertType"), "String") <> "" Then CBOCertType.Text = FnChkDBNull(.Item("CBOCertType"), "String")
                If FnChkDBNull(.Item("CBOAutoMaturity"), "String") <> "" Then CBOAutoMaturity.Text = FnChkDBNull(.Item("CBOAutoMaturity"), "String")
                If FnChkDBNull(.Item("CBOTaxReason"), "String") <> "" Then CBOTaxReason.Text = FnChkDBNull(.Item("CBOTaxReason"), "String")

                TXTPAYTO.Text = FnChkDBNull(.Item("TXTPAYTO"), "String")
                TXTOLD_BANKNAME.Text = FnChkDBNull(.Item("TXTOLD_BANKNAME"), "String")
                TXTOLD_BRNAME.Text = FnChkDBNull(.Item("TXTOLD_BRNAME"), "String")
                TXTOLD_IFSCACCTID.Text = FnChkDBNull(.Item("TXTOLD_IFSCACCTID"), "String")
                TXTIFSC.Text = FnChkDBNull(.Item("TXTIFSC"), "String")
                TXTBankName.Text = FnChkDBNull(.Item("TXTBankName"), "String")
                TXTBrName.Text = FnChkDBNull(.Item("TXTBrName"), "String")
                TXTIFSCAcctID.Text = FnChkDBNull(.Item("TXTIFSCAcctID"), "String")
                ' This reload of TXTOLD_IFICCODE comes after the ReceiptNo load above, so it
                ' decides what the box finally shows.
                TXTOLD_IFICCODE.Text = FnChkDBNull(.Item("TXTOLD_IFICCODE"), "String")
            End With

            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                drControl = dsFlds.Tables("TBLCONTROL").NewRow
                dsFlds.Tables("TBLCONTROL").Rows.Add(drControl)
            End If

            With dsFlds.Tables("TBLCONTROL").Rows(0)
                ' Only OprBrID is restored from TBLCONTROL. NewReceiptNo is not read back into any
                ' control.
                HDNOprBrID.Value = FnChkDBNull(.Item("OprBrID"), "String")
            End With

            ''Header and Detail Control Info               'assigning Hidden control values

            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                drControlDef = dsFlds.Tables("TBLCONTROLDEF").NewRow
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(drControlDef)
            End If

            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                ' Restores the hidden fields so their values are available to the page again after
                ' the DataSet is reloaded.
                HDN_HDU_PK_ID.Value = FnChkDBNull(.Item("HDU_PK_ID"), "String")        'Pk Index Set
                HDN_URL.Value = FnChkDBNull(.Item("URL"), "String")       'Url Id
                HdnDynTlBrChange.Value = FnChkDBNull(.Item("DynTlBrChange"), "String")        '27/11/07
                HDNDisableAll.Value = FnChkDBNull(.Item("DisableAll"), "String")      '15/12/07
            End With

            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then        'OM Task Settings
                drOMTask = dsFlds.Tables("TBLOMTASK").NewRow
                dsFlds.Tables("TBLOMTASK").Rows.Add(drOMTask)
            End If

            ' The OM task row is made sure to exist before FnGetOMTaskGroup receives the DataSet.
            FnGetOMTaskGroup(dsFlds)              'CASA Specific get OM Taskgroup  25/10/07

        Catch ex As Exception
            Throw
        End Try
    End Function
#End Region

#Region "Parent Frm Clear Controls"
    ''' <summary>
    ''' This function has an empty body, so calling it changes nothing.
    ''' </summary>
    Function FnClearParentFrmCtls()      'clear the controls placed on the form
        Try
        Catch ex As Exception
            Throw
        End Try
    End Function
#End Region

#Region "Frm Clear Controls"
    ''' <summary>
    ''' Clears only the certificate type, the two date boxes and the hidden fields. The list
    ''' controls, the slab boxes, the branch, product and account boxes, and the bank detail boxes
    ''' keep their values.
    ''' </summary>
    Function FnClearCtls()       'clear the controls placed on the form
        Try
            TXTCertType.Text = ""
            TTDCertIssDt.Text = ""
            TTDEndDt.Text = ""

            ' Clearing the hidden fields here means a later FnAssignToDataset writes empty strings
            ' into TBLCONTROL and TBLCONTROLDEF.
            HDNOprBrID.Value = ""
            HDN_HDU_PK_ID.Value = ""      'clearing the hiddne controls
            HDN_URL.Value = ""
            HdnDynTlBrChange.Value = ""        '27/11/07
            HDNDisableAll.Value = ""      '15/12/07

        Catch ex As Exception
            Throw
        End Try
    End Function
#End Region

#Region "Parent Frm Clear keyControls"
    Function FnClearParentFrmKeyCtls()     'clear the key controls of the parent form
        Try
        Catch ex As Exception
            Throw
        End Try
    End Function
#End Region

#Region "Frm Clear keyControls"
    ''' <summary>
    ''' Clears the branch, product and account boxes together with both sets of slab boxes, but
    ''' leaves the certificate and bank detail fields alone.
    ''' </summary>
    Function FnClearKeyCtls()      'clear the key controls of the form
        Try

            DTXTBrID.Text = ""
            TXTBrID.Text = ""
            DTXTPrdID.Text = ""
            TXTPrdID.Text = ""
            DTXTAcctID.Text = ""
            TXTAcctID.Text = ""

            ' The slab amount and percentage boxes are cleared along with the key fields, so a new
            ' key starts with no slab figures.
            SLABAMOUNTFRM.Text = ""
            SLABAMOUNTTO.Text = ""
            SLABPERCENTAGE.Text = ""
            PERCENTAGE.Text = ""
            AMOUNTFRM.Text = ""
            AMOUNTTO.Text = ""

        Catch ex As Exception
            Throw
        End Try
    End Function
#End Region

#Region "Frm Focus First Controls"      'FIRST control getting focus after page load 
    ''' <summary>
    ''' Focus goes to TXTCertType only when that box is enabled. If it is disabled, no control is
    ''' given focus.
    ''' </summary>
    Function FnFocusToFirstCtl()
        Try
            ' Both branches do the same thing, so IsChildPage does not change the outcome here.
            If IsChildPage = True Then
                If TXTCertType.Enabled = True Then
                    SetFocus("TXTCertType")
                End If
            Else
                If TXTCertType.Enabled = True Then
                    SetFocus("TXTCertType")
                End If
            End If


        Catch ex As Exception
            Throw
        End Try
    End Function
#End Region

#Region "Enabling Parent Form Controls"
    ''' <summary>
    ''' This function has an empty body, so calling it changes nothing, whatever value of Enabled is
    ''' passed.
    ''' </summary>
    Function FnEnableParentFrmCtls(ByVal Enabled As Boolean)     'enables parent frm key controls 
        Try

        Catch ex As Exception
            Throw
        End Try
    End Function
#End Region


#Region "Enabling Frm Controls"
    ''' <summary>
    ''' Sets the Enabled flag on the four old bank detail boxes from a single argument. The new
    ''' IFSC, bank and branch boxes, the lists and the date boxes are not touched.
    ''' </summary>
    Function FnEnableCtls(ByVal Enabled As Boolean)     'enable/disable the form detail controls
        Try

            TXTOLD_IFICCODE.Enabled = Enabled
            TXTOLD_BANKNAME.Enabled = Enabled
            TXTOLD_IFICCODE.Enabled = Enabled
            TXTOLD_BANKNAME.Enabled = Enabled
            TXTOLD_BRNAME.Enabled = Enabled
            TXTOLD_IFSCACCTID.Enabled = Enabled

        Catch ex As Exception
            Throw
        End Try
    End Function
#End Region

#Region "Enabling Parent Form Button Controls"
    Function FnEnableParentFrmBtnCtls(ByVal Enabled As Boolean)       'enable the parent frm btn controls
        Try

        Catch ex As Exception
            Throw
        End Try
    End Function
#End Region

#Region "Enabling Detail Frm Button Controls"
    Function FnEnableBtnCtls(ByVal Enabled As Boolean)                'enable the form button controls
        Try
        Catch ex As Exception
            Throw
        End Try
    End Function
#End Region

#Region "Enabling Parent KeyFrm Controls"
    Function FnEnableParentFrmKeyCtls(ByVal Enabled As Boolean) 'enable the parent form key  controls
        Try

        Catch ex As Exception
            Throw
        End Try
    End Function
#End Region

#Region "KeyFrm Enabling Controls"
    ''' <summary>
    ''' Sets the Enabled flag on the branch, product and account boxes and on the four old bank
    ''' detail boxes. The boxes with the D prefix keep their current state.
    ''' </summary>
    Function FnEnableKeyCtls(ByVal Enabled As Boolean)    'enable the form key controls
        Try
            TXTBrID.Enabled = Enabled
            TXTPrdID.Enabled = Enabled
            TXTAcctID.Enabled = Enabled

            ' These four boxes are also set by FnEnableCtls, so if both functions are called,
            ' whichever runs last decides whether the boxes are enabled.
            TXTOLD_IFICCODE.Enabled = Enabled
            TXTOLD_BANKNAME.Enabled = Enabled
            TXTOLD_IFSCACCTID.Enabled = Enabled
            TXTOLD_BRNAME.Enabled = Enabled
        Catch ex As Exception
            Throw
        End Try
    End Function
#End Region

#Region "Enabling Parent Form Sub Key Controls"
    ''' <summary>
    ''' This function has an empty body, so calling it changes nothing.
    ''' </summary>
    Function FnEnableParentFrmSubKeyCtls(ByVal Enabled As Boolean)        'enable the parent form sub key controls
        Try
        Catch ex As Exception
            Throw
        End Try
    End Function
#End Region

End Class
End Namespace
