' Moves values between the page's controls and row 0 of the tables in dsFlds, and switches which
' controls the user can edit. FnAssignToDataset copies control values into the dataset,
' FnRetriveFromDs copies them back, and FnClearCtls, FnClearKeyCtls and FnClearDataset blank them.
' FnShowNonKeyFlds switches the page between key entry (the menu id) and detail entry (the address
' grid and fourteen day start/end time fields). FnExecuteValues and FnPrintValues first call
' FnAssignToDataset, then send the serialized dataset through objOMan.FnSetToDB and load the
' returned XML back into dsFlds. Because of that order, a control edit only reaches the server if
' FnAssignToDataset maps it.
#Region "Imports"

Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Math
Imports System.Web
Imports System.Web.UI.WebControls
Imports TTDataClasses
Imports DsChkMdl

Imports System.Security

#End Region

Namespace WELNONO
Partial Class UL_SAM_sScreenTimeRstrct_Add
    Inherits System.Web.UI.Page

#Region "Set Incremental Value from SeqControlable Definition"
    ''--- These procedures are comm for All type of Pages( like List/Add/Mod/View/Delete) ---
#End Region

#Region "User for Page Level Assgn, FillDS/Retr  "

#Region "Set Dataset"

    ''' <summary>
    ''' Each table section first adds a blank row when the table is empty, because the With block
    ''' that follows addresses Rows(0) and would throw IndexOutOfRangeException on an empty table.
    ''' Only row 0 is written; any further rows are left untouched. No value is assigned to the
    ''' function name, so callers receive Nothing.
    ''' </summary>
    Function FnAssignToDataset()
        Try

            ''m_SAM_tScrTimeRstrctHdr

            If dsFlds.Tables("SAM_tScrTimeRstrctHdr").Rows.Count <= 0 Then
                Dim dr As DataRow = dsFlds.Tables("SAM_tScrTimeRstrctHdr").NewRow
                dsFlds.Tables("SAM_tScrTimeRstrctHdr").Rows.Add(dr)
            End If

            With dsFlds.Tables("SAM_tScrTimeRstrctHdr").Rows(0)


                ' Text.ToString stores an empty string, not DBNull, when the box is blank, so the
                ' header columns are never left null by this method.
                .Item("DMenu_Id") = DTXTMenu_Id.Text.ToString
                .Item("Menu_Id") = TXTMenu_Id.Text.ToString

            End With


            ''m_SAM_tAddDetl

            If dsFlds.Tables("SAM_tAddDetl").Rows.Count <= 0 Then
                Dim dr As DataRow = dsFlds.Tables("SAM_tAddDetl").NewRow
                dsFlds.Tables("SAM_tAddDetl").Rows.Add(dr)
            End If

            With dsFlds.Tables("SAM_tAddDetl").Rows(0)


                ' The grid's state travels as four values: grid XML, totals XML, deleted rows and
                ' record count. FnRetriveFromDs writes the same four back through the same
                ' properties, so any column added here needs a matching line there.
                .Item("Address_GrdXml") = GRDAddress.GetGridXml

                .Item("Address_TotXml") = GRDAddress.GetTotXml

                .Item("Address_DelRows") = GRDAddress.GetDelRows

                .Item("Address_GridRecCnt") = GRDAddress.GetRecCnt

            End With

            ''m_SAM_tScrTimeRstrctDetl

            If dsFlds.Tables("SAM_tScrTimeRstrctDetl").Rows.Count <= 0 Then
                Dim dr As DataRow = dsFlds.Tables("SAM_tScrTimeRstrctDetl").NewRow
                dsFlds.Tables("SAM_tScrTimeRstrctDetl").Rows.Add(dr)
            End If

            With dsFlds.Tables("SAM_tScrTimeRstrctDetl").Rows(0)


                ' The times are stored as the raw control text with no parsing or start-before-end
                ' check, so whatever format the time controls produce is passed on unchanged.
                .Item("SundayStartTime") = TIMSundayStartTime.Text.ToString

                .Item("SundayEndTime") = TIMSundayEndTime.Text.ToString

                .Item("MondayStartTime") = TIMMondayStartTime.Text.ToString

                .Item("MondayEndTime") = TIMMondayEndTime.Text.ToString

                .Item("TuesdayStartTime") = TIMTuesdayStartTime.Text.ToString

                .Item("TuesdayEndTime") = TIMTuesdayEndTime.Text.ToString

                .Item("WednesdayStartTime") = TIMWednesdayStartTime.Text.ToString

                .Item("WednesdayEndTime") = TIMWednesdayEndTime.Text.ToString

                .Item("ThursdayStartTime") = TIMThursdayStartTime.Text.ToString

                .Item("ThursdayEndTime") = TIMThursdayEndTime.Text.ToString

                .Item("FridayStartTime") = TIMFridayStartTime.Text.ToString

                .Item("FridayEndTime") = TIMFridayEndTime.Text.ToString

                .Item("SaturdayStartTime") = TIMSaturdayStartTime.Text.ToString

                .Item("SaturdayEndTime") = TIMSaturdayEndTime.Text.ToString

            End With
            ''m_TBLCONTROL
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                Dim dr As DataRow = dsFlds.Tables("TBLCONTROL").NewRow
                dsFlds.Tables("TBLCONTROL").Rows.Add(dr)
            End If
            With dsFlds.Tables("TBLCONTROL").Rows(0)
                ' Hidden-field values are kept in TBLCONTROL and TBLCONTROLDEF so that they make
                ' the same round trip through the dataset as the visible fields.
                .Item("HdnOprBrId") = HDNHdnOprBrId.Value.ToString
            End With
            ''m_TBLCONTROLDEF
            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                Dim dr As DataRow = dsFlds.Tables("TBLCONTROLDEF").NewRow
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(dr)
            End If
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                .Item("HDU_PK_ID") = HDN_HDU_PK_ID.Value.ToString
                .Item("URL") = HDN_URL.Value.ToString
                .Item("DynTlBrChange") = HdnDynTlBrChange.Value.ToString
            End With
            ''TBLOMTASK
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                ' TBLOMTASK gets no control values here, but its row is added before
                ' ProcClearOMTaskDS runs, so that call sees at least one TBLOMTASK row.
                Dim dr As DataRow = dsFlds.Tables("TBLOMTASK").NewRow
                dsFlds.Tables("TBLOMTASK").Rows.Add(dr)
            End If


            ProcClearOMTaskDS(dsFlds)


        Catch
            ' A bare Throw rethrows the original exception with its stack trace intact; the Try
            ' block adds no handling of its own.
            Throw
        End Try
    End Function

#End Region

#Region "Retrive from DS"
    ''' <summary>
    ''' Reverses FnAssignToDataset: the status labels are filled from FnRtnColValue first, and then
    ''' each control is loaded from row 0 of its table. Every value passes through FnChkDBNull with
    ''' a type name, and the result is converted with CType. Reading also changes the dataset,
    ''' because any empty table gets a blank row added.
    ''' </summary>
    Function FnRetriveFromDs()
        Try

            sbRecStatus.InnerText = FnRtnColValue("evRecStatus")
            sbRecModifiedStatus.InnerText = FnRtnColValue("evRecModifiedStatus")
            sbModifiedBy.InnerText = FnRtnColValue("evModifiedBy")
            sbModifiedDate.InnerText = FnRtnColValue("evModifiedDate")

            ''m_SAM_tScrTimeRstrctHdr

            If dsFlds.Tables("SAM_tScrTimeRstrctHdr").Rows.Count <= 0 Then
                Dim dr As DataRow = dsFlds.Tables("SAM_tScrTimeRstrctHdr").NewRow
                dsFlds.Tables("SAM_tScrTimeRstrctHdr").Rows.Add(dr)
            End If

            With dsFlds.Tables("SAM_tScrTimeRstrctHdr").Rows(0)


                DTXTMenu_Id.Text = CType(FnChkDBNull(.Item("DMenu_Id"), "String"), String)
                TXTMenu_Id.Text = CType(FnChkDBNull(.Item("Menu_Id"), "String"), String)

            End With


            ''m_SAM_tAddDetl

            If dsFlds.Tables("SAM_tAddDetl").Rows.Count <= 0 Then
                Dim dr As DataRow = dsFlds.Tables("SAM_tAddDetl").NewRow
                dsFlds.Tables("SAM_tAddDetl").Rows.Add(dr)
            End If

            With dsFlds.Tables("SAM_tAddDetl").Rows(0)


                ' The grid properties that FnAssignToDataset reads are assigned here, so restoring
                ' the grid depends on those properties accepting a set.
                GRDAddress.GetGridXml = CType(FnChkDBNull(.Item("Address_GrdXml"), "String"), String)

                GRDAddress.GetTotXml = CType(FnChkDBNull(.Item("Address_TotXml"), "String"), String)

                GRDAddress.GetDelRows = CType(FnChkDBNull(.Item("Address_DelRows"), "String"), String)

                ' Only the record count is converted as "Int32". The CType cast fails if
                ' FnChkDBNull returns a value that cannot be converted to an integer.
                GRDAddress.GetRecCnt = CType(FnChkDBNull(.Item("Address_GridRecCnt"), "Int32"), Int32)

            End With

            ''m_SAM_tScrTimeRstrctDetl

            If dsFlds.Tables("SAM_tScrTimeRstrctDetl").Rows.Count <= 0 Then
                Dim dr As DataRow = dsFlds.Tables("SAM_tScrTimeRstrctDetl").NewRow
                dsFlds.Tables("SAM_tScrTimeRstrctDetl").Rows.Add(dr)
            End If

            With dsFlds.Tables("SAM_tScrTimeRstrctDetl").Rows(0)


                TIMSundayStartTime.Text = CType(FnChkDBNull(.Item("SundayStartTime"), "String"), String)

                TIMSundayEndTime.Text = CType(FnChkDBNull(.Item("SundayEndTime"), "String"), String)

                TIMMondayStartTime.Text = CType(FnChkDBNull(.Item("MondayStartTime"), "String"), String)

                TIMMondayEndTime.Text = CType(FnChkDBNull(.Item("MondayEndTime"), "String"), String)

                TIMTuesdayStartTime.Text = CType(FnChkDBNull(.Item("TuesdayStartTime"), "String"), String)

                TIMTuesdayEndTime.Text = CType(FnChkDBNull(.Item("TuesdayEndTime"), "String"), String)

                TIMWednesdayStartTime.Text = CType(FnChkDBNull(.Item("WednesdayStartTime"), "String"), String)

                TIMWednesdayEndTime.Text = CType(FnChkDBNull(.Item("WednesdayEndTime"), "String"), String)

                TIMThursdayStartTime.Text = CType(FnChkDBNull(.Item("ThursdayStartTime"), "String"), String)

                TIMThursdayEndTime.Text = CType(FnChkDBNull(.Item("ThursdayEndTime"), "String"), String)

                TIMFridayStartTime.Text = CType(FnChkDBNull(.Item("FridayStartTime"), "String"), String)

                TIMFridayEndTime.Text = CType(FnChkDBNull(.Item("FridayEndTime"), "String"), String)

                TIMSaturdayStartTime.Text = CType(FnChkDBNull(.Item("SaturdayStartTime"), "String"), String)

                TIMSaturdayEndTime.Text = CType(FnChkDBNull(.Item("SaturdayEndTime"), "String"), String)

            End With
            ''m_TBLCONTROL
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                Dim dr As DataRow = dsFlds.Tables("TBLCONTROL").NewRow
                dsFlds.Tables("TBLCONTROL").Rows.Add(dr)
            End If
            With dsFlds.Tables("TBLCONTROL").Rows(0)
                HDNHdnOprBrId.Value = CType(FnChkDBNull(.Item("HdnOprBrId"), "String"), String)
            End With
            ''m_TBLCONTROLDEF
            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                Dim dr As DataRow = dsFlds.Tables("TBLCONTROLDEF").NewRow
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(dr)
            End If
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                HDN_HDU_PK_ID.Value = CType(FnChkDBNull(.Item("HDU_PK_ID"), "String"), String)
                HDN_URL.Value = CType(FnChkDBNull(.Item("URL"), "String"), String)
                HdnDynTlBrChange.Value = CType(FnChkDBNull(.Item("DynTlBrChange"), "String"), String)
            End With
            ''TBLOMTASK
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                Dim dr As DataRow = dsFlds.Tables("TBLOMTASK").NewRow
                dsFlds.Tables("TBLOMTASK").Rows.Add(dr)
            End If

            ' FnGetOMTaskGroup runs last, after every table including TBLOMTASK is known to have a
            ' row.
            FnGetOMTaskGroup(dsFlds)
        Catch
            Throw
        End Try
    End Function
#End Region

#End Region

#Region "User for Clear and Enable, Disable Fields"

#Region "Clear Controls"

    Function FnClearParentFrmCtls()
        Try
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Blanks only the controls; the dataset is untouched, so use FnClearDataset as well to keep
    ''' the two in step. The key fields and HDNHdnOprBrId are not cleared here, and FnClearKeyCtls
    ''' handles the key fields.
    ''' </summary>
    Function FnClearCtls()

        Try

            GRDAddress.ClearGrid()


            'm_SAM_tScrTimeRstrctDetl

            'TIMSundayStartTime

            TIMSundayStartTime.Text = ""

            'TIMSundayEndTime

            TIMSundayEndTime.Text = ""

            'TIMMondayStartTime

            TIMMondayStartTime.Text = ""

            'TIMMondayEndTime

            TIMMondayEndTime.Text = ""

            'TIMTuesdayStartTime

            TIMTuesdayStartTime.Text = ""

            'TIMTuesdayEndTime

            TIMTuesdayEndTime.Text = ""

            'TIMWednesdayStartTime

            TIMWednesdayStartTime.Text = ""

            'TIMWednesdayEndTime

            TIMWednesdayEndTime.Text = ""

            'TIMThursdayStartTime

            TIMThursdayStartTime.Text = ""

            'TIMThursdayEndTime

            TIMThursdayEndTime.Text = ""

            'TIMFridayStartTime

            TIMFridayStartTime.Text = ""

            'TIMFridayEndTime

            TIMFridayEndTime.Text = ""

            'TIMSaturdayStartTime

            TIMSaturdayStartTime.Text = ""

            'TIMSaturdayEndTime

            TIMSaturdayEndTime.Text = ""

            ' Only the three hidden fields backed by TBLCONTROLDEF are reset here.
            HDN_HDU_PK_ID.Value = ""
            HDN_URL.Value = ""
            HdnDynTlBrChange.Value = ""
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Clear Key Controls"
    Function FnClearParentFrmKeyCtls()
        Try
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Clears both the displayed and the entered menu id, which together make up the header key
    ''' mapped to DMenu_Id and Menu_Id.
    ''' </summary>
    Function FnClearKeyCtls()
        Try

            'm_SAM_tScrTimeRstrctHdr

            'DTXTMenu_Id

            DTXTMenu_Id.Text = ""

            'TXTMenu_Id

            TXTMenu_Id.Text = ""

        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Set Focus on First control"
    ''' <summary>
    ''' Both branches do the same thing: focus goes to TIMSundayStartTime only when that control is
    ''' enabled, and otherwise no focus is set.
    ''' </summary>
    Function FnFocusToFirstCtl()
        Try
            If IsChildPage Then
                If TIMSundayStartTime.Enabled Then
                    SetFocus("TIMSundayStartTime")
                End If
            Else
                If TIMSundayStartTime.Enabled Then
                    SetFocus("TIMSundayStartTime")
                End If
            End If
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Enable or Disable Parent Frame Controls"

    Function FnEnableParentFrmCtls(ByVal Enabled As Boolean)
        Try
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Toggles the detail controls together. The add button is an HTML control with a Disabled
    ''' property, so it receives the inverse of Enabled. TXTMenu_Id is left to FnEnableKeyCtls.
    ''' </summary>
    Function FnEnableCtls(ByVal Enabled As Boolean)

        Try

            GRDAddress.Enabled = Enabled

            ' Example: with Enabled = False the grid is disabled and btnAddToGRDAddress.Disabled
            ' becomes True.
            btnAddToGRDAddress.Disabled = Not Enabled

            'm_SAM_tScrTimeRstrctDetl

            'TIMSundayStartTime

            TIMSundayStartTime.Enabled = Enabled

            'TIMSundayEndTime

            TIMSundayEndTime.Enabled = Enabled

            'TIMMondayStartTime

            TIMMondayStartTime.Enabled = Enabled

            'TIMMondayEndTime

            TIMMondayEndTime.Enabled = Enabled

            'TIMTuesdayStartTime

            TIMTuesdayStartTime.Enabled = Enabled

            'TIMTuesdayEndTime

            TIMTuesdayEndTime.Enabled = Enabled

            'TIMWednesdayStartTime

            TIMWednesdayStartTime.Enabled = Enabled

            'TIMWednesdayEndTime

            TIMWednesdayEndTime.Enabled = Enabled

            'TIMThursdayStartTime

            TIMThursdayStartTime.Enabled = Enabled

            'TIMThursdayEndTime

            TIMThursdayEndTime.Enabled = Enabled

            'TIMFridayStartTime

            TIMFridayStartTime.Enabled = Enabled

            'TIMFridayEndTime

            TIMFridayEndTime.Enabled = Enabled

            'TIMSaturdayStartTime

            TIMSaturdayStartTime.Enabled = Enabled

            'TIMSaturdayEndTime

            TIMSaturdayEndTime.Enabled = Enabled

        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Enable or Disable Parent Frame Button Controls"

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
#End Region

#Region "Enable or Disable Parent Key Frame Controls"

    Function FnEnableParentFrmKeyCtls(ByVal Enabled As Boolean)
        Try
        Catch
            Throw
        End Try
    End Function
    Function FnEnableKeyCtls(ByVal Enabled As Boolean)
        Try
            'm_SAM_tScrTimeRstrctHdr

            'TXTMenu_Id

            TXTMenu_Id.Enabled = Enabled

        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Enable or Disable Parent Frame Sub Key Controls"

    Function FnEnableParentFrmSubKeyCtls(ByVal Enabled As Boolean)
        Try
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' The find trigger for the menu id follows the key state. Its Disabled flag is inverted, and
    ''' its CSS class switches between "find" and "finddisabled" so that its look matches.
    ''' </summary>
    Function FnEnableSubKeyCtls(ByVal Enabled As Boolean)
        Try
            'm_SAM_tScrTimeRstrctHdr

            'TXTMenu_Id

            TTFTXTMenu_Id.Disabled = Not Enabled
            ' The old class is removed before the new one is added, so the attribute ends up
            ' holding only the value that matches the current state.
            TTFTXTMenu_Id.Attributes.Remove("Class")
            If Enabled Then
                TTFTXTMenu_Id.Attributes.Add("Class", "find")
            Else
                TTFTXTMenu_Id.Attributes.Add("Class", "finddisabled")
            End If

        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Enable or Disable Parent Frame Other Controls"

    Function FnEnableParentFrmSubCtls(ByVal Enabled As Boolean)
        Try
        Catch
            Throw
        End Try
    End Function
    Function FnEnableSubCtls(ByVal Enabled As Boolean)
        Try
        Catch
            Throw
        End Try
    End Function
#End Region

    ''' <summary>
    ''' Only the SetXml = True path does anything. It copies one column from row 0 of the named
    ''' table into Hdnxml. The table must already have a row, because there is no row check here,
    ''' and CStr throws if the cell holds DBNull.
    ''' </summary>
    Function FnGetOrSetAddDet(ByVal CtlName As String, ByVal TableName As String, ByVal SetXml As Boolean)
        Try
            If SetXml = True Then
                Hdnxml.Value = CStr(dsFlds.Tables(TableName).Rows(0)(CtlName))
            End If

        Catch
            Throw
        End Try
    End Function

#Region "Clear Dataset"

    ''' <summary>
    ''' Resets row 0 of each table to empty values, adding the row when it is missing, as
    ''' FnAssignToDataset does. Unlike FnClearCtls, it also blanks the key columns and HdnOprBrId.
    ''' </summary>
    Function FnClearDataset()

        Try
            'm_SAM_tScrTimeRstrctHdr
            If dsFlds.Tables("SAM_tScrTimeRstrctHdr").Rows.Count <= 0 Then
                Dim dr As DataRow = dsFlds.Tables("SAM_tScrTimeRstrctHdr").NewRow
                dsFlds.Tables("SAM_tScrTimeRstrctHdr").Rows.Add(dr)
            End If

            With dsFlds.Tables("SAM_tScrTimeRstrctHdr").Rows(0)

                'DTXTMenu_Id

                .Item("DMenu_Id") = ""

                'TXTMenu_Id

                .Item("Menu_Id") = ""

            End With

            'm_SAM_tAddDetl
            If dsFlds.Tables("SAM_tAddDetl").Rows.Count <= 0 Then
                Dim dr As DataRow = dsFlds.Tables("SAM_tAddDetl").NewRow
                dsFlds.Tables("SAM_tAddDetl").Rows.Add(dr)
            End If

            With dsFlds.Tables("SAM_tAddDetl").Rows(0)

                .Item("Address_GrdXml") = ""

                .Item("Address_TotXml") = ""

                .Item("Address_DelRows") = ""

                ' The record count is reset to numeric 0 rather than an empty string, which keeps
                ' it in line with the "Int32" read in FnRetriveFromDs.
                .Item("Address_GridRecCnt") = 0

            End With

            'm_SAM_tScrTimeRstrctDetl
            If dsFlds.Tables("SAM_tScrTimeRstrctDetl").Rows.Count <= 0 Then
                Dim dr As DataRow = dsFlds.Tables("SAM_tScrTimeRstrctDetl").NewRow
                dsFlds.Tables("SAM_tScrTimeRstrctDetl").Rows.Add(dr)
            End If

            With dsFlds.Tables("SAM_tScrTimeRstrctDetl").Rows(0)

                'TIMSundayStartTime

                .Item("SundayStartTime") = ""

                'TIMSundayEndTime

                .Item("SundayEndTime") = ""

                'TIMMondayStartTime

                .Item("MondayStartTime") = ""

                'TIMMondayEndTime

                .Item("MondayEndTime") = ""

                'TIMTuesdayStartTime

                .Item("TuesdayStartTime") = ""

                'TIMTuesdayEndTime

                .Item("TuesdayEndTime") = ""

                'TIMWednesdayStartTime

                .Item("WednesdayStartTime") = ""

                'TIMWednesdayEndTime

                .Item("WednesdayEndTime") = ""

                'TIMThursdayStartTime

                .Item("ThursdayStartTime") = ""

                'TIMThursdayEndTime

                .Item("ThursdayEndTime") = ""

                'TIMFridayStartTime

                .Item("FridayStartTime") = ""

                'TIMFridayEndTime

                .Item("FridayEndTime") = ""

                'TIMSaturdayStartTime

                .Item("SaturdayStartTime") = ""

                'TIMSaturdayEndTime

                .Item("SaturdayEndTime") = ""

            End With
            ''m_TBLCONTROL
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                Dim dr As DataRow = dsFlds.Tables("TBLCONTROL").NewRow
                dsFlds.Tables("TBLCONTROL").Rows.Add(dr)
            End If
            With dsFlds.Tables("TBLCONTROL").Rows(0)
                .Item("HdnOprBrId") = ""
            End With
            ''m_TBLCONTROLDEF
            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                Dim dr As DataRow = dsFlds.Tables("TBLCONTROLDEF").NewRow
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(dr)
            End If
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                .Item("HDU_PK_ID") = ""
                .Item("URL") = ""
                .Item("DynTlBrChange") = ""
            End With
            ''TBLOMTASK
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                Dim dr As DataRow = dsFlds.Tables("TBLOMTASK").NewRow
                dsFlds.Tables("TBLOMTASK").Rows.Add(dr)
            End If

            ' As in FnAssignToDataset, the TBLOMTASK row exists before ProcClearOMTaskDS receives
            ' the dataset.
            ProcClearOMTaskDS(dsFlds)


        Catch
            Throw
        End Try

    End Function

#End Region

#Region "Show or Hide All Fields "

    ''' <summary>
    ''' Switches between the key stage and the detail stage. With ShwNonKeyflds = True on a
    ''' non-child page, the detail controls are enabled and the key controls disabled, and False
    ''' reverses this. On a child page the parent-frame methods are always passed False, whatever
    ''' the mode.
    ''' </summary>
    Function FnShowNonKeyFlds(ByVal ShwNonKeyflds As Boolean, Optional ByVal IsSetFocus As Boolean = True)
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

            ' The page's own controls follow the mode on both child and non-child pages: detail
            ' controls take ShwNonKeyflds and key controls take its inverse.
            FnEnableCtls(ShwNonKeyflds)
            FnEnableSubCtls(ShwNonKeyflds)
            FnEnableKeyCtls(Not ShwNonKeyflds)
            FnEnableSubKeyCtls(Not ShwNonKeyflds)

            ' Focus moves to the first control of the stage just enabled: TIMSundayStartTime in
            ' detail mode and TXTMenu_Id in key mode. Passing IsSetFocus = False leaves focus
            ' where it is.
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

    ''' <summary>
    ''' Both branches focus TXTMenu_Id, and only when it is enabled.
    ''' </summary>
    Function FnFocusToFirstKCtl()
        Try
            If IsChildPage Then
                If TXTMenu_Id.Enabled Then
                    SetFocus("TXTMenu_Id")
                End If
            Else
                If TXTMenu_Id.Enabled Then
                    SetFocus("TXTMenu_Id")
                End If
            End If
        Catch
            Throw
        End Try
    End Function

#End Region

#Region " Selection Command Execution "

    ''' <summary>
    ''' The order matters. Controls are copied into dsFlds first, evDateTime is stamped, the dataset
    ''' is serialized and sent through FnSetToDB, and the reply is parsed back into dsFlds before
    ''' FnExecuteTask runs.
    ''' </summary>
    Function FnExecuteValues()
        Try
            FnAssignToDataset()

            ' The timestamp is the date in Global_asax.DateFormat, two spaces, then TimeOfDay
            ' text. For example, 14:05:09.5 renders its time part as "14:05:09.5000000".
            Call FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            ' FnSetToDB must return at least two elements. Element 0 becomes this function's
            ' result, and element 1 is the XML reloaded into dsFlds.
            Dim ResultSet() As String = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)

            ' Reloading overwrites dsFlds with the returned data, so values the server changes
            ' replace what the user entered before FnExecuteTask sees the dataset.
            objXmlMsg.FuncGetXMLString(ResultSet(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)

            FnExecuteValues = ResultSet(0)

            FnExecuteTask(False)

        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Runs the same assign, stamp, send, reload and task sequence as FnExecuteValues, with the
    ''' same two-element reply rule, so any change to the save path has to be made in both methods.
    ''' </summary>
    Function FnPrintValues()
        Try
            FnAssignToDataset()

            Call FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim ResultSet() As String = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)

            objXmlMsg.FuncGetXMLString(ResultSet(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)

            FnPrintValues = ResultSet(0)

            FnExecuteTask(False)

        Catch
            Throw
        End Try
    End Function

#End Region

End Class
End Namespace
