' Keeps the user time-restriction page's controls and the shared dataset dsFlds in step, using
' only row 0 of each of the dsFlds tables it touches. FnAssignToDataset copies control values into
' those rows, FnRetriveFromDs copies them back, and FnClearDataset, FnClearCtls and FnClearKeyCtls
' blank the stored values or the controls. FnShowNonKeyFlds switches the page between key entry
' (the user id and its find button) and non-key entry (holiday checkbox, address grid and the
' fourteen day start and end times), then moves focus to the first usable field. FnExecuteValues
' and FnPrintValues fill the dataset and stamp evDateTime. They then send the dataset as XML
' through objOMan.FnSetToDB and load the returned XML back into dsFlds before running
' FnExecuteTask.
#Region "Imports"
Imports System
Imports System.Data
Imports System.Collections.Generic
Imports System.Configuration
Imports System.Data.OleDb
Imports VB = Microsoft.VisualBasic
Imports ProcXmlObj
Imports TTsetup
Imports TTProGlobal
Imports TTProcExecute
Imports TTHTMLEncryptDecrypt
Imports System.Web.UI
Imports System.Web.UI.Page
Imports TableOperations
Imports TTFilesUpload
#End Region

Namespace WELNONO
Partial Public Class UL_UserTimeRestriction_Add
    Inherits System.Web.UI.Page


#Region "FnAssignToDataset"


    ''' <summary>
    ''' Copies what is on screen into row 0 of each table, so that FnExecuteValues and FnPrintValues
    ''' serialize the values the user entered; each table gets an empty row first if it has none,
    ''' and any rows after row 0 are left as they are.
    ''' </summary>
    Public Function FnAssignToDataset()
        Try


            ''Assigning values to the dataset''



            '----------------------------------------------------------
            'To Add a row if no row exists in the Dataset table
            '----------------------------------------------------------
            Dim drNew As DataRow
            Dim drAddress As DataRow
            Dim drd As DataRow
            Dim drc As DataRow
            Dim OMTaskRow As DataRow

            ' Rows(0) throws IndexOutOfRangeException on an empty table, so each block first adds
            ' a new row when Rows.Count is zero; the same guard is repeated before every With
            ' below.
            If dsFlds.Tables("SAM_tUsrTimeRstrct_h").Rows.Count <= 0 Then
                drNew = dsFlds.Tables("SAM_tUsrTimeRstrct_h").NewRow()
                dsFlds.Tables("SAM_tUsrTimeRstrct_h").Rows.Add(drNew)
            End If
            With dsFlds.Tables("SAM_tUsrTimeRstrct_h").Rows(0)
                .Item("DUsrId") = DTXTUsrId.Text.ToString
                .Item("UsrId") = TXTUsrId.Text.ToString
                ' The checkbox state is stored through FnRtnBlnValue, and FnRetriveFromDs restores
                ' it with FnSetBlnValue from the same column, so both sides must use the same
                ' column.
                .Item("AllowHolidayAccess") = FnRtnBlnValue(CHKAllowHolidayAccess)
            End With
            If dsFlds.Tables("tAddress").Rows.Count <= 0 Then
                drAddress = dsFlds.Tables("tAddress").NewRow()
                dsFlds.Tables("tAddress").Rows.Add(drAddress)
            End If
            With dsFlds.Tables("tAddress").Rows(0)
                ' The address grid is saved as four linked values: grid XML, totals XML,
                ' deleted-row list and record count. FnRetriveFromDs writes them back into the
                ' same four GRDADDRESS properties, so adding or renaming one column means changing
                ' both methods and FnClearDataset.
                .Item("ADDRESS_GrdXml") = GRDADDRESS.GetGridXml
                .Item("ADDRESS_TotXml") = GRDADDRESS.GetTotXml
                .Item("ADDRESS_DelRows") = GRDADDRESS.GetDelRows
                .Item("ADDRESS_GridRecCnt") = GRDADDRESS.GetRecCnt
            End With
            If dsFlds.Tables("SAM_tUsrTimeRstrct_d").Rows.Count <= 0 Then
                drd = dsFlds.Tables("SAM_tUsrTimeRstrct_d").NewRow()
                dsFlds.Tables("SAM_tUsrTimeRstrct_d").Rows.Add(drd)
            End If
            With dsFlds.Tables("SAM_tUsrTimeRstrct_d").Rows(0)
                ' The time boxes are stored as raw text with no parsing or range check, so an
                ' empty box becomes an empty string in its column; each day has a start and an end
                ' column, fourteen in all.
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
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                drc = dsFlds.Tables("TBLCONTROL").NewRow()
                dsFlds.Tables("TBLCONTROL").Rows.Add(drc)
            End If
            With dsFlds.Tables("TBLCONTROL").Rows(0)
                ' Hidden-field values go into TBLCONTROL and TBLCONTROLDEF so they travel with the
                ' dataset through FnSetToDB and come back through FnRetriveFromDs.
                .Item("HdnOprBrId") = HDNHdnOprBrId.Value.ToString
            End With
            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                OMTaskRow = dsFlds.Tables("TBLCONTROLDEF").NewRow()
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(OMTaskRow)
            End If
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                .Item("HDU_PK_ID") = HDN_HDU_PK_ID.Value.ToString
                .Item("URL") = HDN_URL.Value.ToString
                .Item("DynTlBrChange") = HdnDynTlBrChange.Value.ToString
            End With

            ' TBLOMTASK gets no control values here, only a guaranteed row 0 before the whole
            ' dataset is handed to ProcClearOMTaskDS.
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                drNew = dsFlds.Tables("TBLOMTASK").NewRow()
                dsFlds.Tables("TBLOMTASK").Rows.Add(drNew)
            End If
            ProcClearOMTaskDS(dsFlds)


        Catch
            ' A bare Throw rethrows the caught exception with its original stack trace, so callers
            ' see the real failing line; every method in this class uses the same pattern.
            Throw
        End Try


    End Function
#End Region

#Region "FnRetriveFromDs"


    ''' <summary>
    ''' Mirror of FnAssignToDataset: it fills the controls from row 0 of each table and adds an
    ''' empty row first when a table is empty, so a fresh dataset yields whatever FnChkDBNull
    ''' returns for unset columns.
    ''' </summary>
    Public Function FnRetriveFromDs()
        Try
            ' The status-bar texts come from FnRtnColValue by ev-prefixed names, not from the
            ' dsFlds tables, so they are filled even when every table is empty.
            Me.sbRecStatus.InnerText = FnRtnColValue("evRecStatus")
            Me.sbRecModifiedStatus.InnerText = FnRtnColValue("evRecModifiedStatus")
            Me.sbModifiedBy.InnerText = FnRtnColValue("evModifiedBy")
            Me.sbModifiedDate.InnerText = FnRtnColValue("evModifiedDate")
            ''Retrieving values from dataset to the Page Controls''

            '----------------------------------------------------------
            'To Add a row if no row exists in the Dataset table
            '----------------------------------------------------------
            Dim drNew As DataRow
            Dim drd As DataRow
            Dim drc As DataRow
            Dim OMTaskRow As DataRow
            Dim drAddress As DataRow
            '----------------------------------------------------------
            If dsFlds.Tables("SAM_tUsrTimeRstrct_h").Rows.Count <= 0 Then
                drNew = dsFlds.Tables("SAM_tUsrTimeRstrct_h").NewRow()
                dsFlds.Tables("SAM_tUsrTimeRstrct_h").Rows.Add(drNew)
            End If
            With dsFlds.Tables("SAM_tUsrTimeRstrct_h").Rows(0)
                ' Each stored value is passed through FnChkDBNull with a type name before it
                ' reaches a control: "String" for text fields and "Int32" for the grid record
                ' count.
                DTXTUsrId.Text = FnChkDBNull(.Item("DUsrId"), "String")
                TXTUsrId.Text = FnChkDBNull(.Item("UsrId"), "String")
                FnSetBlnValue(CHKAllowHolidayAccess, FnChkDBNull(.Item("AllowHolidayAccess"), "String"))
            End With
            If dsFlds.Tables("tAddress").Rows.Count <= 0 Then
                drAddress = dsFlds.Tables("tAddress").NewRow()
                dsFlds.Tables("tAddress").Rows.Add(drAddress)
            End If
            With dsFlds.Tables("tAddress").Rows(0)
                GRDADDRESS.GetGridXml = FnChkDBNull(.Item("ADDRESS_GrdXml"), "String")
                GRDADDRESS.GetTotXml = FnChkDBNull(.Item("ADDRESS_TotXml"), "String")
                GRDADDRESS.GetDelRows = FnChkDBNull(.Item("ADDRESS_DelRows"), "String")
                ' The record count is the only value read as "Int32", which matches the numeric 0
                ' that FnClearDataset stores in this column.
                GRDADDRESS.GetRecCnt = FnChkDBNull(.Item("ADDRESS_GridRecCnt"), "Int32")
            End With

            '----------------------------------------------------------
            If dsFlds.Tables("SAM_tUsrTimeRstrct_d").Rows.Count <= 0 Then
                drd = dsFlds.Tables("SAM_tUsrTimeRstrct_d").NewRow()
                dsFlds.Tables("SAM_tUsrTimeRstrct_d").Rows.Add(drd)
            End If
            With dsFlds.Tables("SAM_tUsrTimeRstrct_d").Rows(0)
                TIMSundayStartTime.Text = FnChkDBNull(.Item("SundayStartTime"), "String")
                TIMSundayEndTime.Text = FnChkDBNull(.Item("SundayEndTime"), "String")
                TIMMondayStartTime.Text = FnChkDBNull(.Item("MondayStartTime"), "String")
                TIMMondayEndTime.Text = FnChkDBNull(.Item("MondayEndTime"), "String")
                TIMTuesdayStartTime.Text = FnChkDBNull(.Item("TuesdayStartTime"), "String")
                TIMTuesdayEndTime.Text = FnChkDBNull(.Item("TuesdayEndTime"), "String")
                TIMWednesdayStartTime.Text = FnChkDBNull(.Item("WednesdayStartTime"), "String")
                TIMWednesdayEndTime.Text = FnChkDBNull(.Item("WednesdayEndTime"), "String")
                TIMThursdayStartTime.Text = FnChkDBNull(.Item("ThursdayStartTime"), "String")
                TIMThursdayEndTime.Text = FnChkDBNull(.Item("ThursdayEndTime"), "String")
                TIMFridayStartTime.Text = FnChkDBNull(.Item("FridayStartTime"), "String")
                TIMFridayEndTime.Text = FnChkDBNull(.Item("FridayEndTime"), "String")
                TIMSaturdayStartTime.Text = FnChkDBNull(.Item("SaturdayStartTime"), "String")
                TIMSaturdayEndTime.Text = FnChkDBNull(.Item("SaturdayEndTime"), "String")
            End With
            '----------------------------------------------------------
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                drc = dsFlds.Tables("TBLCONTROL").NewRow()
                dsFlds.Tables("TBLCONTROL").Rows.Add(drc)
            End If
            With dsFlds.Tables("TBLCONTROL").Rows(0)
                HDNHdnOprBrId.Value = FnChkDBNull(.Item("HdnOprBrId"), "String")
            End With
            '----------------------------------------------------------
            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                OMTaskRow = dsFlds.Tables("TBLCONTROLDEF").NewRow()
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(OMTaskRow)
            End If
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                HDN_HDU_PK_ID.Value = FnChkDBNull(.Item("HDU_PK_ID"), "String")
                HDN_URL.Value = FnChkDBNull(.Item("URL"), "String")
                HdnDynTlBrChange.Value = FnChkDBNull(.Item("DynTlBrChange"), "String")
            End With
            '----------------------------------------------------------
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                drNew = dsFlds.Tables("TBLOMTASK").NewRow()
                dsFlds.Tables("TBLOMTASK").Rows.Add(drNew)
            End If
            ' FnGetOMTaskGroup is called last, only after TBLOMTASK has been given a row 0.
            FnGetOMTaskGroup(dsFlds)


        Catch
            Throw

        End Try

    End Function

#End Region

#Region "FnClearParentFrmCtls"
    Public Function FnClearParentFrmCtls()
        Try

        Catch
            Throw
        End Try

    End Function
#End Region

#Region "FnClearCtls"


    ''' <summary>
    ''' Blanks the non-key controls only. The user id is cleared separately by FnClearKeyCtls so a
    ''' caller can keep the key while resetting the details, and dsFlds is left untouched;
    ''' FnClearDataset resets the stored values.
    ''' </summary>
    Public Function FnClearCtls()
        Try

            ''Setting Page Controls to null''
            Me.FnSetBlnValue(CHKAllowHolidayAccess, False)
            ' The address grid is reset through its own ClearGrid rather than by clearing its four
            ' XML and count properties one by one.
            GRDADDRESS.ClearGrid()
            TIMSundayStartTime.Text = ""
            TIMSundayEndTime.Text = ""
            TIMMondayStartTime.Text = ""
            TIMMondayEndTime.Text = ""
            TIMTuesdayStartTime.Text = ""
            TIMTuesdayEndTime.Text = ""
            TIMWednesdayStartTime.Text = ""
            TIMWednesdayEndTime.Text = ""
            TIMThursdayStartTime.Text = ""
            TIMThursdayEndTime.Text = ""
            TIMFridayStartTime.Text = ""
            TIMFridayEndTime.Text = ""
            TIMSaturdayStartTime.Text = ""
            TIMSaturdayEndTime.Text = ""
            HDN_HDU_PK_ID.Value = ""
            HDN_URL.Value = ""
            HdnDynTlBrChange.Value = ""

        Catch
            Throw

        End Try

    End Function
#End Region

#Region "FnClearParentFrmKeyCtls"
    Public Function FnClearParentFrmKeyCtls()
        Try

        Catch
            Throw
        End Try

    End Function
#End Region

#Region "FnClearKeyCtls"


    ''' <summary>
    ''' Clears both the visible user id box and DTXTUsrId, the two key values that FnAssignToDataset
    ''' writes to the header row.
    ''' </summary>
    Public Function FnClearKeyCtls()
        Try

            ''Setting Page Key Controls to null''
            DTXTUsrId.Text = ""
            TXTUsrId.Text = ""

        Catch
            Throw
        End Try
    End Function
#End Region

#Region "FnFocusToFirstCtl"

    ''' <summary>
    ''' Focus goes to the Sunday start time box only while it is enabled. FnShowNonKeyFlds enables
    ''' it before calling here, so the call order there matters.
    ''' </summary>
    Public Function FnFocusToFirstCtl()
        Try
            If IsChildPage Then
                If TIMSundayStartTime.Enabled = True Then
                    SetFocus("TIMSundayStartTime")
                End If

            Else
                If TIMSundayStartTime.Enabled = True Then
                    SetFocus("TIMSundayStartTime")
                End If

            End If

        Catch
            Throw
        End Try

    End Function
#End Region

#Region "FnEnableParentFrmCtls"
    Public Function FnEnableParentFrmCtls(ByVal Enabled As Boolean)
        Try

        Catch
            Throw
        End Try

    End Function
#End Region

#Region "FnEnableCtls"

    ''' <summary>
    ''' Switches every non-key input together. The add button for the address grid exposes Disabled
    ''' instead of Enabled, so it takes the inverted flag.
    ''' </summary>
    Public Function FnEnableCtls(ByVal Enabled As Boolean)
        Try

            ''Enabling Page Controls''
            CHKAllowHolidayAccess.Enabled = Enabled
            GRDADDRESS.Enabled = Enabled
            btnAddToGRDADDRESS.Disabled = Not Enabled
            TIMSundayStartTime.Enabled = Enabled
            TIMSundayEndTime.Enabled = Enabled
            TIMMondayStartTime.Enabled = Enabled
            TIMMondayEndTime.Enabled = Enabled
            TIMTuesdayStartTime.Enabled = Enabled
            TIMTuesdayEndTime.Enabled = Enabled
            TIMWednesdayStartTime.Enabled = Enabled
            TIMWednesdayEndTime.Enabled = Enabled
            TIMThursdayStartTime.Enabled = Enabled
            TIMThursdayEndTime.Enabled = Enabled
            TIMFridayStartTime.Enabled = Enabled
            TIMFridayEndTime.Enabled = Enabled
            TIMSaturdayStartTime.Enabled = Enabled
            TIMSaturdayEndTime.Enabled = Enabled

        Catch
            Throw
        End Try

    End Function
#End Region

#Region "FnEnableParentFrmBtnCtls"
    Public Function FnEnableParentFrmBtnCtls(ByVal Enabled As Boolean)
        Try

        Catch
            Throw
        End Try

    End Function
#End Region

#Region "FnEnableBtnCtls"

    Public Function FnEnableBtnCtls(ByVal Enabled As Boolean)
        Try

        Catch
            Throw
        End Try

    End Function
#End Region

#Region "FnEnableParentFrmKeyCtls"
    Public Function FnEnableParentFrmKeyCtls(ByVal Enabled As Boolean)
        Try

        Catch
            Throw
        End Try

    End Function
#End Region

#Region "FnEnableKeyCtls"


    ''' <summary>
    ''' Only TXTUsrId is switched here; the find button beside it is handled by FnEnableSubKeyCtls.
    ''' </summary>
    Public Function FnEnableKeyCtls(ByVal Enabled As Boolean)
        Try

            ''Enabling Page Key Controls''
            TXTUsrId.Enabled = Enabled

        Catch
            Throw
        End Try

    End Function
#End Region

#Region "FnEnableParentFrmSubKeyCtls"
    Public Function FnEnableParentFrmSubKeyCtls(ByVal Enabled As Boolean)
        Try

        Catch
            Throw
        End Try

    End Function
#End Region

#Region "FnEnableSubKeyCtls"
    ''' <summary>
    ''' The user id find button uses Disabled, so the flag is inverted. The class attribute is
    ''' removed before being added again, leaving a single value, "find" or "finddisabled", that
    ''' matches the button's state.
    ''' </summary>
    Public Function FnEnableSubKeyCtls(ByVal Enabled As Boolean)
        Try

            ''Enabling Page Sub Key Controls''

            TTFTXTUsrId.Disabled = Not Enabled
            TTFTXTUsrId.Attributes.Remove("Class")
            If Enabled Then
                TTFTXTUsrId.Attributes.Add("Class", "find")
            Else
                TTFTXTUsrId.Attributes.Add("Class", "finddisabled")
            End If

        Catch
            Throw
        End Try

    End Function
#End Region

#Region "FnEnableParentFrmSubCtls"
    Public Function FnEnableParentFrmSubCtls(ByVal Enabled As Boolean)
        Try

        Catch
            Throw
        End Try

    End Function
#End Region

#Region "FnEnableSubCtls"
    Public Function FnEnableSubCtls(ByVal Enabled As Boolean)
        Try

        Catch
            Throw
        End Try

    End Function
#End Region

#Region "FnGetOrSetDet"

    ''' <summary>
    ''' When SetXml is True, copies column CtlName of row 0 of TableName into Hdnxml; when it is
    ''' False, nothing happens. For example, ("ADDRESS_GrdXml", "tAddress", True) puts the grid XML
    ''' saved by FnAssignToDataset into Hdnxml. No row is added here, so the table must already have
    ''' row 0.
    ''' </summary>
    Public Function FnGetOrSetAddDet(ByVal CtlName As String, ByVal TableName As String, ByVal SetXml As Boolean)
        Try
            If SetXml = True Then
                Hdnxml.Value = dsFlds.Tables(TableName).Rows(0)(CtlName)
            End If
        Catch
            Throw
        End Try


    End Function
#End Region

#Region "FnClearDataset"


    ''' <summary>
    ''' Resets row 0 of every table to empty strings, adding a row where a table has none, so that
    ''' FnRetriveFromDs afterwards shows a blank form without any index errors.
    ''' </summary>
    Public Function FnClearDataset()
        Try


            ''Setting Dataset to null
            '----------------------------------------------------------
            'To Add a row if no row exists in the Dataset table
            '----------------------------------------------------------
            Dim drNew As DataRow
            Dim drAddress As DataRow
            Dim drc As DataRow
            Dim drd As DataRow
            Dim OMTaskRow As DataRow

            '----------------------------------------------------------
            If dsFlds.Tables("SAM_tUsrTimeRstrct_h").Rows.Count <= 0 Then
                drNew = dsFlds.Tables("SAM_tUsrTimeRstrct_h").NewRow()
                dsFlds.Tables("SAM_tUsrTimeRstrct_h").Rows.Add(drNew)
            End If
            With dsFlds.Tables("SAM_tUsrTimeRstrct_h").Rows(0)
                .Item("DUsrId") = ""
                .Item("UsrId") = ""
                .Item("AllowHolidayAccess") = ""
            End With
            If dsFlds.Tables("tAddress").Rows.Count <= 0 Then
                drAddress = dsFlds.Tables("tAddress").NewRow()
                dsFlds.Tables("tAddress").Rows.Add(drAddress)
            End If
            With dsFlds.Tables("tAddress").Rows(0)
                .Item("ADDRESS_GrdXml") = ""
                .Item("ADDRESS_TotXml") = ""
                .Item("ADDRESS_DelRows") = ""
                ' The grid record count is reset to the number 0, not an empty string, because
                ' FnRetriveFromDs reads it back as "Int32".
                .Item("ADDRESS_GridRecCnt") = 0
            End With
            '----------------------------------------------------------
            If dsFlds.Tables("SAM_tUsrTimeRstrct_d").Rows.Count <= 0 Then
                drd = dsFlds.Tables("SAM_tUsrTimeRstrct_d").NewRow()
                dsFlds.Tables("SAM_tUsrTimeRstrct_d").Rows.Add(drd)
            End If
            With dsFlds.Tables("SAM_tUsrTimeRstrct_d").Rows(0)
                .Item("SundayStartTime") = ""
                .Item("SundayEndTime") = ""
                .Item("MondayStartTime") = ""
                .Item("MondayEndTime") = ""
                .Item("TuesdayStartTime") = ""
                .Item("TuesdayEndTime") = ""
                .Item("WednesdayStartTime") = ""
                .Item("WednesdayEndTime") = ""
                .Item("ThursdayStartTime") = ""
                .Item("ThursdayEndTime") = ""
                .Item("FridayStartTime") = ""
                .Item("FridayEndTime") = ""
                .Item("SaturdayStartTime") = ""
                .Item("SaturdayEndTime") = ""
            End With
            '----------------------------------------------------------
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                drc = dsFlds.Tables("TBLCONTROL").NewRow()
                dsFlds.Tables("TBLCONTROL").Rows.Add(drc)
            End If
            With dsFlds.Tables("TBLCONTROL").Rows(0)
                .Item("HdnOprBrId") = ""
            End With
            '----------------------------------------------------------
            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                OMTaskRow = dsFlds.Tables("TBLCONTROLDEF").NewRow()
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(OMTaskRow)
            End If
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                .Item("HDU_PK_ID") = ""
                .Item("URL") = ""
                .Item("DynTlBrChange") = ""
            End With
            '----------------------------------------------------------
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                drNew = dsFlds.Tables("TBLOMTASK").NewRow()
                dsFlds.Tables("TBLOMTASK").Rows.Add(drNew)
            End If
            '----------------------------------------------------------

            ProcClearOMTaskDS(dsFlds)

        Catch
            Throw
        End Try

    End Function
#End Region

#Region "FnShowNonKeyFlds"

    ''' <summary>
    ''' Switches the page between key mode and detail mode. With ShwNonKeyflds True on a non-child
    ''' page, the parent's detail controls turn on and its key controls turn off, the page's details
    ''' turn on, and the user id and find button turn off. False gives the opposite. On a child
    ''' page, the parent form's controls are turned off in both cases.
    ''' </summary>
    Public Function FnShowNonKeyFlds(ByVal ShwNonKeyflds As Boolean, Optional ByVal IsSetFocus As Boolean = True)


        Try

            '' IF ShwNonKeyflds is True then Enables the Non key fields
            '' else Enables Key Fields 
            '' Sets the focus to the First field in Non key fields if ShwNonKeyflds is True else it sets it to the Key Fields 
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

            ' The enable calls must run before the focus calls below, because both focus methods
            ' skip SetFocus when their target control is disabled.
            FnEnableCtls(ShwNonKeyflds)
            FnEnableSubCtls(ShwNonKeyflds)
            FnEnableKeyCtls(Not ShwNonKeyflds)
            FnEnableSubKeyCtls(Not ShwNonKeyflds)

            ' IsSetFocus False keeps the enabled state changes but leaves focus where it is.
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

#Region "FnFocusToFirstKCtl"

    Public Function FnFocusToFirstKCtl()
        Try
            If IsChildPage Then
                If TXTUsrId.Enabled = True Then
                    SetFocus("TXTUsrId")
                End If
            Else
                If TXTUsrId.Enabled = True Then
                    SetFocus("TXTUsrId")
                End If
            End If
        Catch


            Throw
        End Try

    End Function
#End Region

#Region "FnExecuteValues"

    ''' <summary>
    ''' Runs the save round trip in a fixed order: controls to dataset, timestamp, dataset and
    ''' ColnEntVar to XML, FnSetToDB, then the returned XML back into dsFlds. It returns
    ''' ArrOutput(0), and FnExecuteTask(False) runs only after dsFlds has been reloaded.
    ''' </summary>
    Public Function FnExecuteValues()
        Dim ArrOutput As String()
        Try
            FnAssignToDataset()
            ' evDateTime is the date in Global_asax.DateFormat, then two spaces, then
            ' TimeOfDay.ToString, which gives hh:mm:ss with a seven-digit fraction when the
            ' fraction is not zero.
            FnChangeColValues("evDateTime", VB.Format(VB.Now.Date, Global_asax.DateFormat) & "  " & VB.Now.TimeOfDay.ToString(), False)
            ' FnSetToDB must return at least two elements: element 1 is parsed back into dsFlds
            ' and element 0 becomes the method's result, so a shorter array throws
            ' IndexOutOfRangeException here.
            ArrOutput = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            ' FuncGetXMLString loads the returned XML into the same dsFlds and ColnEntVar, so
            ' values changed by the call are visible to FnExecuteTask and to a later
            ' FnRetriveFromDs.
            objXmlMsg.FuncGetXMLString(ArrOutput(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)

            FnExecuteValues = ArrOutput(0)
            FnExecuteTask(False)


        Catch
            Throw
        End Try


    End Function

#End Region

#Region "FnPrintValues"
    ''' <summary>
    ''' Follows exactly the same steps as FnExecuteValues, including the FnSetToDB call and the
    ''' reload of dsFlds, so any change to one sequence should be made in both.
    ''' </summary>
    Public Function FnPrintValues()
        Dim ArrOutput As String()
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", VB.Format(VB.Now.Date, Global_asax.DateFormat) & "  " & VB.Now.TimeOfDay.ToString(), False)
            ArrOutput = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(ArrOutput(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)

            FnPrintValues = ArrOutput(0)
            FnExecuteTask(False)

        Catch
            Throw
        End Try
    End Function
#End Region

End Class
End Namespace
