' Runs a user leave-block form by keeping a one-row DataSet, dsFlds, in step with the page
' controls. FnInitDataset builds the DataSet, and FnAssignToDataset copies control values into it.
' Each server-call method then stamps evDateTime, serializes dsFlds through objXmlMsg, sends it to
' an objOMan method and parses the reply XML back into dsFlds before running FnExecuteTask(False).
' FnRetriveFromDs copies the reply back to the controls. FnShowNonKeyFlds switches the form
' between key entry (user ID) and detail entry, and Session("ParentPgAction") carries the first
' letter of the operation tag between calls.
#Region "Imports"
Imports System.Data.SqlClient
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports PrileZoCommonFunctions.TTCommonFunctions
Imports CALLANIX.SysAdmin
Imports CALLANIX.sysadmin.DAL_SysAdmin
#End Region

Namespace WELNONO
Partial Public Class UL_UserLeaveBlock_Add
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Splits KeyWords on StrSeperator: part 3 becomes the user ID and part 2 picks the toolbar
    ''' mode. For example, parts a, b, C, U01 set TXTUsrID to "U01", set ToolTxt to "C" and call
    ''' FnToolbarActions("M", True).
    ''' </summary>
    Function ProcRetKeyFldValFrmSes(ByVal KeyWords As String)
        Try

            Dim StrVals() As String = Split(KeyWords, StrSeperator) : Dim ArrLen As Integer = StrVals.Length - 1


            ' The loop acts only at index 3, so parts after index 3 are ignored. With fewer than
            ' four parts the body never runs and TXTUsrID keeps its current text.
            For II As Integer = 3 To ArrLen
                Select Case II
                    Case 3
                        TXTUsrID.Text = StrVals(3).ToString()
                End Select
            Next


            If StrVals.Length > 2 Then
                ' "C" keeps ToolTxt as "C" but drives the toolbar in mode "M". An empty part
                ' becomes "Z", and any other value is passed through unchanged.
                Select Case StrVals(2)
                    Case "C"
                        ToolTxt.Value = StrVals(2)
                        FnToolbarActions("M", True)
                    Case ""
                        ToolTxt.Value = "Z"
                        FnToolbarActions("Z", True)
                    Case Else

                        ToolTxt.Value = StrVals(2)
                        FnToolbarActions(ToolTxt.Value, True)
                End Select
            Else
                ' With two parts or fewer, ToolTxt becomes "Z" but FnToolbarActions is not called,
                ' so the toolbar keeps its current state.
                ToolTxt.Value = "Z"
            End If

        Catch ex As Exception
            ' Each method here rethrows with a bare Throw, which keeps the original stack trace
            ' and leaves error handling to the caller.
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Stores the first character of the operation tag in Session("ParentPgAction").
    ''' ViewState("OprtnTagTemp") is used when present, otherwise the evOprtnTag column. A leading
    ''' "G" is stored as "N", so "GX" gives "N" and "E1" gives "E".
    ''' </summary>
    Function FnAsgnSessionVar()
        Try


            ' This is a late-bound comparison, so an empty string in ViewState also compares equal
            ' to Nothing and falls through to the evOprtnTag column.
            If ViewState("OprtnTagTemp") <> Nothing Then
                If Left(ViewState("OprtnTagTemp"), 1) = "G" Then
                    Session("ParentPgAction") = "N"
                Else
                    Session("ParentPgAction") = Left(ViewState("OprtnTagTemp"), 1)
                End If
            Else
                If Left(FnRtnColValue("evOprtnTag"), 1) = "G" Then
                    Session("ParentPgAction") = "N"
                Else
                    Session("ParentPgAction") = Left(FnRtnColValue("evOprtnTag"), 1)
                End If
            End If

        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Reverses FnAssgnSessionVar by putting the saved letter into ToolTxt and the evOprtnTag
    ''' column. FnAssignToDataset then refreshes row 0 from the controls so the next server call
    ''' carries both.
    ''' </summary>
    Function FnRetSessionVar()
        Try
            ToolTxt.Value = Session("ParentPgAction")
            FnChangeColValues("evOprtnTag", ToolTxt.Value, False)
            FnAssignToDataset()
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Saves through objOMan.FnSetToDB, passing blnAllowOverride, and returns the status string in
    ''' StrStat(0). The reply XML in StrStat(1) is parsed back into dsFlds, so FnRetriveFromDs can
    ''' show the stored result.
    ''' </summary>
    Function FnSaveValues()
        Try
            FnAssignToDataset()
            ' The timestamp is the date in Global_asax.DateFormat, two spaces, then the TimeSpan
            ' text of the time of day, for example the formatted date followed by "
            ' 14:03:27.1234567".
            FnChangeColValues("evDateTime", CStr(Format(Now.Date, Global_asax.DateFormat)) & "  " & CStr(Now.TimeOfDay.ToString), False)
            ' The three-slot array is replaced by the array objOMan returns, and only slots 0 and
            ' 1 are read.
            Dim StrStat(2) As String
            ' FuncGetXMLString runs after the call, so control values assigned before it are
            ' overwritten by whatever the reply contains.
            StrStat = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride) : objXmlMsg.FuncGetXMLString(StrStat(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnSaveValues = StrStat(0) : FnExecuteTask(False)
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Fetches through FnFetchFrmDB. FnGetUnauthorised, FnGetHistoryValues and FnGetDraftValues
    ''' have the same body, so the record returned depends only on what dsFlds and its event columns
    ''' hold when they are called.
    ''' </summary>
    Function FnRetValues() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", CStr(Format(Now.Date, Global_asax.DateFormat)) & "  " & CStr(Now.TimeOfDay.ToString), False)
            Dim StrStat(2) As String
            StrStat = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg)) : objXmlMsg.FuncGetXMLString(StrStat(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnRetValues = StrStat(0) : FnExecuteTask(False)
        Catch ex As Exception
            Throw
        End Try
    End Function
    Function FnGetUnauthorised() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", CStr(Format(Now.Date, Global_asax.DateFormat)) & "  " & CStr(Now.TimeOfDay.ToString), False)
            Dim StrStat(2) As String
            StrStat = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg)) : objXmlMsg.FuncGetXMLString(StrStat(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetUnauthorised = StrStat(0) : FnExecuteTask(False)
        Catch ex As Exception
            Throw
        End Try
    End Function
    Function FnGetHistoryValues() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", CStr(Format(Now.Date, Global_asax.DateFormat)) & "  " & CStr(Now.TimeOfDay.ToString), False)
            Dim StrStat(2) As String
            StrStat = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg)) : objXmlMsg.FuncGetXMLString(StrStat(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetHistoryValues = StrStat(0) : FnExecuteTask(False)
        Catch ex As Exception
            Throw
        End Try
    End Function
    Function FnGetDraftValues() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", CStr(Format(Now.Date, Global_asax.DateFormat)) & "  " & CStr(Now.TimeOfDay.ToString), False)
            Dim StrStat(2) As String
            StrStat = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg)) : objXmlMsg.FuncGetXMLString(StrStat(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetDraftValues = StrStat(0) : FnExecuteTask(False)
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Same sequence as the fetch methods but calls FnDeleteFrmDB, and returns the status from
    ''' StrStat(0).
    ''' </summary>
    Function FnDeleteValues() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", CStr(Format(Now.Date, Global_asax.DateFormat)) & "  " & CStr(Now.TimeOfDay.ToString), False)
            Dim StrStat(2) As String
            StrStat = objOMan.FnDeleteFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg)) : objXmlMsg.FuncGetXMLString(StrStat(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnDeleteValues = StrStat(0) : FnExecuteTask(False)
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Must run before any other dataset method, because they all read Rows(0) of table 0 and
    ''' TBLOMTASK. The detail table has fifteen string columns. Each D-prefixed column pairs with a
    ''' DTXT control and the plain column with its TXT control.
    ''' </summary>
    Function FnInitDataset()
        Try
            Dim dr As DataRow : dsFlds = New DataSet : dsFlds.DataSetName = "DETAIL"

            dsFlds.Tables.Add("Table") : With dsFlds.Tables(0).Columns : .Add("DUsrID", Type.GetType("System.String")) : .Add("UsrID", Type.GetType("System.String")) : .Add("UsrName", Type.GetType("System.String")) : .Add("DEmpId", Type.GetType("System.String")) : .Add("EmpId", Type.GetType("System.String")) : .Add("DBrId", Type.GetType("System.String")) : .Add("BrId", Type.GetType("System.String")) : .Add("DDefaultRoleId", Type.GetType("System.String")) : .Add("DefaultRoleId", Type.GetType("System.String")) : .Add("FromDate", Type.GetType("System.String")) : .Add("ToDate", Type.GetType("System.String")) : .Add("BlockStatus", Type.GetType("System.String")) : .Add("Blocked", Type.GetType("System.String")) : .Add("KeyFields", Type.GetType("System.String")) : .Add("HDU_PK_ID", Type.GetType("System.String")) : End With
            ' Exactly one row is added, and it is the only row the form reads and writes.
            dr = dsFlds.Tables(0).NewRow()
            dsFlds.Tables(0).Rows.Add(dr)

            ' The TBLOMTASK row is added before its columns. DataTable gives existing rows the new
            ' columns as DBNull, so the row ends up with all seven fields.
            dsFlds.Tables.Add("TBLOMTASK")
            dr = dsFlds.Tables("TBLOMTASK").NewRow()
            dsFlds.Tables("TBLOMTASK").Rows.Add(dr)

            With dsFlds.Tables("TBLOMTASK").Columns : .Add("CTLID", Type.GetType("System.String")) : .Add("ENABLE", Type.GetType("System.String")) : .Add("VISIBLE", Type.GetType("System.String")) : .Add("READONLY", Type.GetType("System.String")) : .Add("ROWHIDE", Type.GetType("System.String")) : .Add("CLEARCTL", Type.GetType("System.String")) : .Add("FOCUSTOCTRL", Type.GetType("System.String")) : End With
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Copies every form value into row 0. Blocked is stored as the text from FnRtnBlnValue, and
    ''' BlockStatus as the value of the selected list item.
    ''' </summary>
    Function FnAssignToDataset()
        Try
            Dim dr As DataRow : dr = dsFlds.Tables(0).Rows(0)

            dr("DUsrID") = DTXTUsrID.Text.ToString
            dr("UsrID") = TXTUsrID.Text.ToString
            dr("UsrName") = TXTUsrName.Text.ToString
            dr("DEmpId") = DTXTEmpId.Text.ToString
            dr("EmpId") = TXTEmpId.Text.ToString
            dr("DBrId") = DTXTBrId.Text.ToString
            dr("BrId") = TXTBrId.Text.ToString
            dr("DDefaultRoleId") = DTXTDefaultRoleId.Text.ToString
            dr("DefaultRoleId") = TXTDefaultRoleId.Text.ToString
            dr("FromDate") = TTDFromDate.Text.ToString
            dr("ToDate") = TTDToDate.Text.ToString
            dr("BlockStatus") = CBOBlockStatus.SelectedItem.Value.ToString
            dr("Blocked") = FnRtnBlnValue(CHKBlocked)
            dr("KeyFields") = HDNKeyFields.Value.ToString
            dr("HDU_PK_ID") = HDN_HDU_PK_ID.Value.ToString
            ' Recreates the TBLOMTASK row if it was removed, because ProcClearOMTaskDS runs on it
            ' next.
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                dr = dsFlds.Tables("TBLOMTASK").NewRow()
                dsFlds.Tables("TBLOMTASK").Rows.Add(dr)
            End If
            ProcClearOMTaskDS(dsFlds)
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Mirror of FnAssignToDataset. Each column passes through FnChkDBNull with "String", so DBNull
    ''' values arrive in the controls as text.
    ''' </summary>
    Function FnRetriveFromDs()
        Try
            Dim dr As DataRow : dr = dsFlds.Tables(0).Rows(0)
            DTXTUsrID.Text = FnChkDBNull(dr("DUsrID"), "String")
            TXTUsrID.Text = FnChkDBNull(dr("UsrID"), "String")
            TXTUsrName.Text = FnChkDBNull(dr("UsrName"), "String")
            DTXTEmpId.Text = FnChkDBNull(dr("DEmpId"), "String")
            TXTEmpId.Text = FnChkDBNull(dr("EmpId"), "String")
            DTXTBrId.Text = FnChkDBNull(dr("DBrId"), "String")
            TXTBrId.Text = FnChkDBNull(dr("BrId"), "String")
            DTXTDefaultRoleId.Text = FnChkDBNull(dr("DDefaultRoleId"), "String")
            TXTDefaultRoleId.Text = FnChkDBNull(dr("DefaultRoleId"), "String")
            TTDFromDate.Text = FnChkDBNull(dr("FromDate"), "String")
            TTDToDate.Text = FnChkDBNull(dr("ToDate"), "String")
            ' FindByValue returns Nothing when no item has the stored BlockStatus value, and this
            ' line then throws. The stored value has to match one of the list values.
            CBOBlockStatus.ClearSelection() : CBOBlockStatus.Items.FindByValue(FnChkDBNull(dr("BlockStatus"), "String")).Selected = True
            FnSetBlnValue(CHKBlocked, FnChkDBNull(dr("Blocked"), "String"))
            HDNKeyFields.Value = FnChkDBNull(dr("KeyFields"), "String")
            HDN_HDU_PK_ID.Value = FnChkDBNull(dr("HDU_PK_ID"), "String")
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                dr = dsFlds.Tables("TBLOMTASK").NewRow()
                dsFlds.Tables("TBLOMTASK").Rows.Add(dr)
            End If
            ' Called after the controls are filled so FnGetOMTaskGroup acts on the refreshed form.
            FnGetOMTaskGroup(dsFlds)

            ' The status-bar labels come from the event columns that the last reply filled.
            sbRecStatus.InnerText = FnRtnColValue("evRecStatus")
            sbRecModifiedStatus.InnerText = FnRtnColValue("evRecModifiedStatus")
            sbModifiedBy.InnerText = FnRtnColValue("evModifiedBy")
            sbModifiedDate.InnerText = FnRtnColValue("evModifiedDate")
        Catch ex As Exception
            Throw
        End Try
    End Function
    Function FnClearParentFrmCtls()
        Try

        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Clears only the detail fields. The user ID pair and HDNKeyFields are kept so the current key
    ''' stays on screen, while the date range is also cleared here.
    ''' </summary>
    Function FnClearCtls()
        Try

            TXTUsrName.Text = ""
            DTXTEmpId.Text = "" : TXTEmpId.Text = ""
            DTXTBrId.Text = "" : TXTBrId.Text = ""
            TTDFromDate.Text = "" : TTDToDate.Text = ""
            DTXTDefaultRoleId.Text = "" : TXTDefaultRoleId.Text = ""
            CBOBlockStatus.ClearSelection()
            FnSetBlnValue(CHKBlocked, CStr(False))
            HDN_HDU_PK_ID.Value = ""
        Catch ex As Exception
            Throw
        End Try
    End Function
    Function FnClearParentFrmKeyCtls()
        Try

        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Clears the user ID pair and the date range, which FnClearCtls also clears.
    ''' </summary>
    Function FnClearKeyCtls()
        Try

            DTXTUsrID.Text = "" : TXTUsrID.Text = ""
            TTDFromDate.Text = "" : TTDToDate.Text = ""


        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Blanks every column of row 0 with "" rather than DBNull, then resets TBLOMTASK the same way
    ''' FnAssignToDataset does.
    ''' </summary>
    Function FnClearDataset()
        Try
            Dim dr As DataRow : dr = dsFlds.Tables(0).Rows(0)

            dr("DUsrID") = ""
            dr("UsrID") = ""
            dr("UsrName") = ""
            dr("DEmpId") = ""
            dr("EmpId") = ""
            dr("DBrId") = ""
            dr("BrId") = ""
            dr("DDefaultRoleId") = ""
            dr("DefaultRoleId") = ""
            dr("FromDate") = ""
            dr("ToDate") = ""
            dr("BlockStatus") = ""
            dr("Blocked") = ""
            dr("KeyFields") = ""
            dr("HDU_PK_ID") = ""
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                dr = dsFlds.Tables("TBLOMTASK").NewRow()
                dsFlds.Tables("TBLOMTASK").Rows.Add(dr)
            End If
            ProcClearOMTaskDS(dsFlds)
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Both branches do the same thing. Focus moves to TXTUsrName only when it is enabled.
    ''' </summary>
    Function FnFocusToFirstCtl()
        Try
            If IsChildPage = True Then
                If TXTUsrName.Enabled Then SetFocus("TXTUsrName")
            Else
                If TXTUsrName.Enabled Then SetFocus("TXTUsrName")
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function
    Function FnEnableParentFrmCtls(ByVal Enabled As Boolean)
        Try

        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Toggles the eight detail inputs together. TXTUsrID is left out because FnEnableKeyCtls sets
    ''' it to the opposite state.
    ''' </summary>
    Function FnEnableCtls(ByVal Enabled As Boolean)
        Try
            TXTUsrName.Enabled = Enabled : TXTEmpId.Enabled = Enabled : TXTBrId.Enabled = Enabled : TTDFromDate.Enabled = Enabled : TTDToDate.Enabled = Enabled : TXTDefaultRoleId.Enabled = Enabled : CBOBlockStatus.Enabled = Enabled : CHKBlocked.Enabled = Enabled
        Catch ex As Exception
            Throw
        End Try
    End Function
    Function FnEnableParentFrmBtnCtls(ByVal Enabled As Boolean)
        Try

        Catch ex As Exception
            Throw
        End Try
    End Function
    Function FnEnableBtnCtls(ByVal Enabled As Boolean)
        Try

        Catch ex As Exception
            Throw
        End Try
    End Function
    Function FnEnableParentFrmSubCtls(ByVal Enabled As Boolean)
        Try

        Catch ex As Exception
            Throw
        End Try
    End Function
    Function FnEnableSubCtls(ByVal Enabled As Boolean)
        Try
            If Enabled Then

            Else

            End If
        Catch ex As Exception
            Throw
        End Try
    End Function
    Function FnEnableParentFrmSubKeyCtls(ByVal Enabled As Boolean)
        Try

        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' The lookup button is disabled, and its CSS class is switched between "find" and
    ''' "finddisabled". The old Class attribute is removed first so only one value remains.
    ''' </summary>
    Function FnEnableSubKeyCtls(ByVal Enabled As Boolean)
        Try
            TTFTXTUsrID.Disabled = Not Enabled : TTFTXTUsrID.Attributes.Remove("Class") : If Enabled Then TTFTXTUsrID.Attributes.Add("Class", "find") Else TTFTXTUsrID.Attributes.Add("Class", "finddisabled")
        Catch ex As Exception
            Throw
        End Try
    End Function
    Function FnEnableParentFrmKeyCtls(ByVal Enabled As Boolean)
        Try

        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Only TXTUsrID counts as a key control on this form.
    ''' </summary>
    Function FnEnableKeyCtls(ByVal Enabled As Boolean)
        Try
            TXTUsrID.Enabled = Enabled
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Acts only when SetXml is True, copying the row-0 column named by CtlName into Hdnxml. With
    ''' SetXml False nothing changes.
    ''' </summary>
    Function FnGetOrSetAddDet(ByVal CtlName As String, ByVal TableName As String, ByVal SetXml As Boolean)
        Try
            If SetXml Then Hdnxml.Value = dsFlds.Tables(0).Rows(0).Item(CtlName)
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Key and detail controls are always set to opposite states. On a child page all parent-frame
    ''' groups are disabled instead. For example, ShwNonKeyflds True on a non-child page enables the
    ''' detail fields, disables TXTUsrID and the lookup button, and focuses TXTUsrName.
    ''' </summary>
    Function FnShowNonKeyFlds(ByVal ShwNonKeyflds As Boolean, Optional ByVal IsSetFocus As Boolean = True)
        Try
            If IsChildPage = True Then
                FnEnableParentFrmCtls(False) : FnEnableParentFrmSubCtls(False) : FnEnableParentFrmKeyCtls(False) : FnEnableParentFrmSubKeyCtls(False)
            Else
                FnEnableParentFrmCtls(ShwNonKeyflds) : FnEnableParentFrmSubCtls(ShwNonKeyflds) : FnEnableParentFrmKeyCtls(Not ShwNonKeyflds) : FnEnableParentFrmSubKeyCtls(Not ShwNonKeyflds)
            End If
            FnEnableCtls(ShwNonKeyflds) : FnEnableSubCtls(ShwNonKeyflds) : FnEnableKeyCtls(Not ShwNonKeyflds) : FnEnableSubKeyCtls(Not ShwNonKeyflds)
            If IsSetFocus = True Then
                If ShwNonKeyflds = True Then FnFocusToFirstCtl() Else FnFocusToFirstKCtl()
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Focuses TXTUsrID only when it is enabled, and both branches do the same thing.
    ''' </summary>
    Function FnFocusToFirstKCtl()
        Try
            If IsChildPage = True Then
                If TXTUsrID.Enabled Then SetFocus("TXTUsrID")
            Else
                If TXTUsrID.Enabled Then SetFocus("TXTUsrID")
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Same body as FnSaveValues, including the blnAllowOverride flag passed to FnSetToDB.
    ''' </summary>
    Function FnExecuteValues()
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", CStr(Format(Now.Date, Global_asax.DateFormat)) & "  " & CStr(Now.TimeOfDay.ToString), False)
            Dim StrStat(2) As String
            StrStat = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride) : objXmlMsg.FuncGetXMLString(StrStat(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnExecuteValues = StrStat(0) : FnExecuteTask(False)
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Sends the current form state together with CtlName and EventName to FnCallFrmUIEvent, then
    ''' merges the reply into dsFlds and returns its status, as the other server calls do.
    ''' </summary>
    Function FnUIEventRtnFuncs(ByVal CtlName As String, ByVal EventName As String) As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", CStr(Format(Now.Date, Global_asax.DateFormat)) & "  " & CStr(Now.TimeOfDay.ToString), False)
            Dim StrStat(2) As String
            StrStat = objOMan.FnCallFrmUIEvent(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), CtlName, EventName) : objXmlMsg.FuncGetXMLString(StrStat(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnUIEventRtnFuncs = StrStat(0) : FnExecuteTask(False)
        Catch ex As Exception
            Throw
        End Try
    End Function
End Class
End Namespace
