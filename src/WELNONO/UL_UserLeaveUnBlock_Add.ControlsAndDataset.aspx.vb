' Code-behind for a web form that edits one user's leave block or unblock record. Field values
' travel from the page controls into row 0 of the dataset dsFlds, are turned into XML for objOMan,
' and the XML reply is parsed back into dsFlds with FuncGetXMLString. FnRetriveFromDs copies the
' dataset back into the controls and the status labels. FnInitDataset must run before any method
' that reads Rows(0). FnAsgnSessionVar and FnRetSessionVar carry the operation tag across pages
' through Session("ParentPgAction").
Imports System.Data.SqlTypes
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Imports TTDataAccess
Imports TTUtils
Imports OM_SysAdmin
Imports DAL_SysAdmin

Namespace WELNONO
    Partial Public Class UL_UserLeaveUnBlock_Add
        Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "
        'This function is used to display values within Search controls of the key control template in the
        'Add, Modify and Delete cases.

        Public Function ProcRetKeyFldValFrmSes(ByVal KeyWords As String) As Object
            ' Each method here wraps its body in Try with a bare Throw in the Catch, which
            ' rethrows the same exception with its stack trace intact, so error handling is left
            ' to the caller.
            Try
                Dim SrchIndex, TotFlds As Integer
                Dim KWords() As String
                ' Positions are fixed: element 2 holds the action and element 3 holds the user ID.
                ' For example, a four-element key string with "M" at index 2 and "U01" at index 3
                ' puts "U01" in TXTUsrID and "M" in ToolTxt.
                KWords = Split(KeyWords, StrSeperator)
                TotFlds = KWords.Length - 1
                ' The loop starts at 3 and only case 3 acts, so with three or fewer elements
                ' TotFlds is below 3, the loop body never runs, and TXTUsrID keeps its current
                ' text.
                For SrchIndex = 3 To TotFlds
                    Select Case SrchIndex
                        Case 3
                            DirectCast(TXTUsrID, TextBox).Text = KWords(3).ToString()
                    End Select
                Next

                ' A "C" action stays in ToolTxt, but the toolbar is set up as for "M". An empty
                ' action becomes "Z". With fewer than three elements no toolbar call is made and
                ' only ToolTxt is set to "Z".
                If KWords.Length > 2 Then
                    Select Case KWords(2)
                        Case "C"
                            ToolTxt.Value = KWords(2)
                            FnToolbarActions("M", True)
                        Case ""
                            ToolTxt.Value = "Z"
                            FnToolbarActions("Z", True)
                        Case Else
                            ' Any other action, such as "M", is stored unchanged and passed to the
                            ' toolbar as it is.
                            ToolTxt.Value = KWords(2)
                            FnToolbarActions(ToolTxt.Value, True)
                    End Select
                Else
                    ToolTxt.Value = "Z"
                End If
            Catch
                Throw
            End Try
        End Function
#End Region
        Public Function FnAsgnSessionVar() As Object

            Try
                ' The stored tag comes first. The evOprtnTag column of the dataset is used only
                ' when the view-state entry "OprtnTagTemp" is absent.
                If ViewState("OprtnTagTemp") <> Nothing Then
                    ' Only the first character of the tag is kept, and a leading "G" is mapped to
                    ' "N". For example, a tag starting with "G" stores "N", while one starting
                    ' with "M" stores "M". FnRetSessionVar reads this value back.
                    If Left(CStr(ViewState("OprtnTagTemp")), 1) = "G" Then
                        Session("ParentPgAction") = "N"
                    Else
                        Session("ParentPgAction") = Left(CStr(ViewState("OprtnTagTemp")), 1)
                    End If
                Else
                    If Left(FnRtnColValue("evOprtnTag"), 1) = "G" Then
                        Session("ParentPgAction") = "N"
                    Else
                        Session("ParentPgAction") = Left(FnRtnColValue("evOprtnTag"), 1)
                    End If
                End If
            Catch
                Throw
            End Try
        End Function
        Public Function FnRetSessionVar() As Object
            Try
                ' This restores the action saved by FnAsgnSessionVar into ToolTxt and into
                ' evOprtnTag, then copies the controls into the dataset so the restored tag and
                ' the current fields agree.
                ToolTxt.Value = CStr(Session("ParentPgAction"))
                FnChangeColValues("evOprtnTag", ToolTxt.Value, False)
                FnAssignToDataset()
            Catch
                Throw
            End Try
        End Function
        Public Function FnSaveValues() As Object
            Dim ArrResult() As String
            Try
                ' The controls are copied into the dataset first, so the XML sent below carries
                ' what is on screen now rather than older dataset values.
                FnAssignToDataset()
                ' The timestamp is the date in Global_asax.DateFormat, then two spaces, then
                ' TimeOfDay.ToString. For example, 14:05:09 plus fractional seconds gives the date
                ' text followed by "  14:05:09.1234567".
                FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
                ' FnSetToDB returns a string array. Element 0 becomes this function's result, and
                ' element 1 is the reply XML. blnAllowOverride is passed along with the request.
                ArrResult = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
                ' The reply is handed to FuncGetXMLString together with dsFlds and the error and
                ' schema variables, so the dataset is refreshed from the reply before
                ' FnExecuteTask runs.
                objXmlMsg.FuncGetXMLString(ArrResult(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
                FnSaveValues = ArrResult(0)
                ' FnExecuteTask(False) runs last, after the reply has been loaded into dsFlds.
                FnExecuteTask(False)

            Catch
                Throw
            End Try
        End Function
        Public Function FnRetValues() As String
            Dim ArrResult() As String
            Try
                FnAssignToDataset()
                FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
                ' The request goes to FnFetchFrmDB. It is built the same way as in FnSaveValues:
                ' the controls are copied to the dataset, evDateTime is stamped, and the dataset
                ' is turned into XML.
                ArrResult = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg))
                objXmlMsg.FuncGetXMLString(ArrResult(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
                FnRetValues = ArrResult(0)
                FnExecuteTask(False)
            Catch
                Throw
            End Try
        End Function
        Public Function FnGetUnauthorised() As String
            Dim ArrResult() As String
            Try
                FnAssignToDataset()
                FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
                ' This repeats FnRetValues call for call. Only the function name differs, so what
                ' the fetch returns depends on the dataset columns, such as the operation tag, at
                ' the time of the call.
                ArrResult = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg))
                objXmlMsg.FuncGetXMLString(ArrResult(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
                FnGetUnauthorised = ArrResult(0)
                FnExecuteTask(False)
            Catch
                Throw
            End Try
        End Function
        Public Function FnGetHistoryValues() As String
            Dim ArrResult() As String
            Try
                FnAssignToDataset()
                FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
                ' This is the same fetch sequence as FnRetValues. The function name is the only
                ' difference.
                ArrResult = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg))
                objXmlMsg.FuncGetXMLString(ArrResult(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
                FnGetHistoryValues = ArrResult(0)
                FnExecuteTask(False)
            Catch
                Throw
            End Try
        End Function
        Public Function FnGetDraftValues() As String
            Dim ArrResult() As String
            Try
                FnAssignToDataset()
                FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
                ' This is the same fetch sequence as FnRetValues. The function name is the only
                ' difference.
                ArrResult = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg))
                objXmlMsg.FuncGetXMLString(ArrResult(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
                FnGetDraftValues = ArrResult(0)
                FnExecuteTask(False)
            Catch
                Throw
            End Try
        End Function
        Public Function FnDeleteValues() As String
            Dim ArrResult() As String
            Try
                FnAssignToDataset()
                FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
                ' The request goes to FnDeleteFrmDB. The dataset still receives the reply XML, so
                ' after a delete dsFlds holds whatever the reply contains.
                ArrResult = objOMan.FnDeleteFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg))
                objXmlMsg.FuncGetXMLString(ArrResult(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
                FnDeleteValues = ArrResult(0)
                FnExecuteTask(False)
            Catch
                Throw
            End Try
        End Function
        Public Function FnInitDataset()
            Dim DtRdoTmpRow As DataRow
            Try
                ' A new dataset named "DETAIL" replaces any earlier dsFlds, so values assigned
                ' before this call are lost.
                dsFlds = New DataSet()
                dsFlds.DataSetName = "DETAIL"
                ' The first table gets 15 string columns. Names with a leading D, such as DUsrID,
                ' pair with the DTXT controls, and the other names pair with the TXT, TTD, CBO,
                ' CHK and HDN controls.
                dsFlds.Tables.Add("Table")
                With dsFlds.Tables(0)
                    With .Columns
                        .Add("DUsrID", Type.GetType("System.String"))
                        .Add("UsrID", Type.GetType("System.String"))
                        .Add("UsrName", Type.GetType("System.String"))
                        .Add("DEmpId", Type.GetType("System.String"))
                        .Add("EmpId", Type.GetType("System.String"))
                        .Add("DBrId", Type.GetType("System.String"))
                        .Add("BrId", Type.GetType("System.String"))
                        .Add("DDefaultRoleId", Type.GetType("System.String"))
                        .Add("DefaultRoleId", Type.GetType("System.String"))
                        .Add("FromDate", Type.GetType("System.String"))
                        .Add("ToDate", Type.GetType("System.String"))
                        .Add("BlockStatus", Type.GetType("System.String"))
                        .Add("Blocked", Type.GetType("System.String"))
                        .Add("KeyFields", Type.GetType("System.String"))
                        .Add("HDU_PK_ID", Type.GetType("System.String"))
                    End With
                    ' Exactly one empty row is added. Every other method addresses Rows(0), so
                    ' this row must exist before they are called.
                    DtRdoTmpRow = dsFlds.Tables(0).NewRow()
                    dsFlds.Tables(0).Rows.Add(DtRdoTmpRow)
                End With

                dsFlds.Tables.Add("TBLOMTASK")
                ' The row is added before the columns. Each column added afterwards gives that
                ' existing row a DBNull value.
                DtRdoTmpRow = dsFlds.Tables("TBLOMTASK").NewRow()
                dsFlds.Tables("TBLOMTASK").Rows.Add(DtRdoTmpRow)
                With dsFlds.Tables("TBLOMTASK").Columns
                    .Add("CTLID", Type.GetType("System.String"))
                    .Add("ENABLE", Type.GetType("System.String"))
                    .Add("VISIBLE", Type.GetType("System.String"))
                    .Add("READONLY", Type.GetType("System.String"))
                    .Add("ROWHIDE", Type.GetType("System.String"))
                    .Add("CLEARCTL", Type.GetType("System.String"))
                    .Add("FOCUSTOCTRL", Type.GetType("System.String"))
                End With
            Catch
                Throw
            End Try
        End Function

        Public Function FnAssignToDataset()
            Try
                ' Every field is written into row 0. This overwrites the reply values that
                ' FuncGetXMLString loaded earlier.
                With dsFlds.Tables(0).Rows(0)
                    .Item("DUsrID") = DTXTUsrID.Text.ToString
                    .Item("UsrID") = TXTUsrID.Text.ToString
                    .Item("UsrName") = TXTUsrName.Text.ToString
                    .Item("DEmpId") = DTXTEmpId.Text.ToString
                    .Item("EmpId") = TXTEmpId.Text.ToString
                    .Item("DBrId") = DTXTBrId.Text.ToString
                    .Item("BrId") = TXTBrId.Text.ToString
                    .Item("DDefaultRoleId") = DTXTDefaultRoleId.Text.ToString
                    .Item("DefaultRoleId") = TXTDefaultRoleId.Text.ToString
                    .Item("FromDate") = TTDFromDate.Text.ToString
                    .Item("ToDate") = TTDToDate.Text.ToString
                    ' SelectedItem is read directly, so CBOBlockStatus needs a selected item when
                    ' this runs.
                    .Item("BlockStatus") = CBOBlockStatus.SelectedItem.Value.ToString
                    .Item("Blocked") = FnRtnBlnValue(CHKBlocked)
                    .Item("KeyFields") = HDNKeyFields.Value.ToString
                    .Item("HDU_PK_ID") = HDN_HDU_PK_ID.Value.ToString
                End With

                Dim DtRdoTmpRow As DataRow
                ' A TBLOMTASK row is created if none exists, so ProcClearOMTaskDS always receives
                ' a table with at least one row.
                If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                    DtRdoTmpRow = dsFlds.Tables("TBLOMTASK").NewRow()
                    dsFlds.Tables("TBLOMTASK").Rows.Add(DtRdoTmpRow)
                End If
                Call ProcClearOMTaskDS(dsFlds)
            Catch
                Throw
            End Try
        End Function
        Public Function FnRetriveFromDs()
            Try
                With dsFlds.Tables(0).Rows(0)
                    ' Each column is passed through FnChkDBNull with "String" before the CType to
                    ' String, because a direct CType of a DBNull value would throw.
                    DTXTUsrID.Text = CType(FnChkDBNull(.Item("DUsrID"), "String"), String)
                    TXTUsrID.Text = CType(FnChkDBNull(.Item("UsrID"), "String"), String)
                    TXTUsrName.Text = CType(FnChkDBNull(.Item("UsrName"), "String"), String)
                    DTXTEmpId.Text = CType(FnChkDBNull(.Item("DEmpId"), "String"), String)
                    TXTEmpId.Text = CType(FnChkDBNull(.Item("EmpId"), "String"), String)
                    DTXTBrId.Text = CType(FnChkDBNull(.Item("DBrId"), "String"), String)
                    TXTBrId.Text = CType(FnChkDBNull(.Item("BrId"), "String"), String)
                    DTXTDefaultRoleId.Text = CType(FnChkDBNull(.Item("DDefaultRoleId"), "String"), String)
                    TXTDefaultRoleId.Text = CType(FnChkDBNull(.Item("DefaultRoleId"), "String"), String)
                    TTDFromDate.Text = CType(FnChkDBNull(.Item("FromDate"), "String"), String)
                    TTDToDate.Text = CType(FnChkDBNull(.Item("ToDate"), "String"), String)
                    ' The list selection is cleared first, so only the item matched below is
                    ' marked as selected.
                    CBOBlockStatus.ClearSelection()
                    ' The stored BlockStatus must equal the value of an item in CBOBlockStatus. If
                    ' no item matches, FindByValue returns Nothing and setting Selected throws.
                    ' Because FnClearDataset stores "", an item with an empty value is needed
                    ' after a clear.
                    CBOBlockStatus.Items.FindByValue(CType(FnChkDBNull(.Item("BlockStatus"), "String"), String)).Selected = True
                    FnSetBlnValue(CHKBlocked, CType(FnChkDBNull(.Item("Blocked"), "String"), String))
                    HDNKeyFields.Value = CType(FnChkDBNull(.Item("KeyFields"), "String"), String)
                    HDN_HDU_PK_ID.Value = CType(FnChkDBNull(.Item("HDU_PK_ID"), "String"), String)
                End With
                Dim DtRdoTmpRow As DataRow
                ' The TBLOMTASK row is guaranteed here for the same reason as in
                ' FnAssignToDataset, this time before FnGetOMTaskGroup reads the table.
                If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                    DtRdoTmpRow = dsFlds.Tables("TBLOMTASK").NewRow()
                    dsFlds.Tables("TBLOMTASK").Rows.Add(DtRdoTmpRow)
                End If
                Call FnGetOMTaskGroup(dsFlds)
                ' The four status labels are filled from evRecStatus, evRecModifiedStatus,
                ' evModifiedBy and evModifiedDate, after the fields have been loaded.
                sbRecStatus.InnerText = FnRtnColValue("evRecStatus")
                sbRecModifiedStatus.InnerText = FnRtnColValue("evRecModifiedStatus")
                sbModifiedBy.InnerText = FnRtnColValue("evModifiedBy")
                sbModifiedDate.InnerText = FnRtnColValue("evModifiedDate")

            Catch
                Throw
            End Try
        End Function

        Public Function FnClearParentFrmCtls()
            Try
                '"IsChild" is returned as True from Xsl. Then this subroutine is called in form load.
                'On click of Back button from child grid page parent Key fields should remain disabled.
                'Instead of disabling here, Visible can be made false in the Xsl itself. In that case this sub not needed.

            Catch
                Throw
            End Try
        End Function
        Public Function FnClearCtls()
            Try
                With Me

                    ' Only non-key fields are cleared here, and DTXTUsrID and TXTUsrID keep their
                    ' values. HDNKeyFields is cleared neither here nor in FnClearKeyCtls. The From
                    ' and To dates are cleared both here and in FnClearKeyCtls.
                    CType(.TXTUsrName, TextBox).Text = ""
                    .DTXTEmpId.Text = ""
                    CType(.TXTEmpId, TextBox).Text = ""
                    .DTXTBrId.Text = ""
                    CType(.TXTBrId, TextBox).Text = ""
                    .TTDFromDate.Text = ""
                    .TTDToDate.Text = ""
                    .DTXTDefaultRoleId.Text = ""
                    CType(.TXTDefaultRoleId, TextBox).Text = ""
                    .CBOBlockStatus.ClearSelection()
                    ' CStr(False) produces the text "False", which is passed to FnSetBlnValue to
                    ' uncheck CHKBlocked.
                    FnSetBlnValue(.CHKBlocked, CStr(False))
                    .HDN_HDU_PK_ID.Value = ""

                End With

            Catch
                Throw

            End Try
        End Function
        Public Function FnClearParentFrmKeyCtls()
            Try
                'This sub is used in child page and clears the values of Key fields of parent forms.
            Catch
                Throw
            End Try
        End Function
        Public Function FnClearKeyCtls()
            Try
                With Me
                    .DTXTUsrID.Text = ""
                    ' The DirectCast and the CType both target TextBox, so the pair sets the Text
                    ' of TXTUsrID as a single cast would.
                    CType(DirectCast(.TXTUsrID, TextBox), TextBox).Text = ""
                    .TTDFromDate.Text = ""
                    .TTDToDate.Text = ""
                End With
            Catch
                Throw

            End Try
        End Function
        Public Function FnClearDataset()
            Try
                ' Each column gets "" rather than DBNull, so later reads see empty strings.
                ' FnGetOrSetAddDet's CType to String then succeeds.
                With dsFlds.Tables(0).Rows(0)
                    .Item("DUsrID") = ""
                    .Item("UsrID") = ""
                    .Item("UsrName") = ""
                    .Item("DEmpId") = ""
                    .Item("EmpId") = ""
                    .Item("DBrId") = ""
                    .Item("BrId") = ""
                    .Item("DDefaultRoleId") = ""
                    .Item("DefaultRoleId") = ""
                    .Item("FromDate") = ""
                    .Item("ToDate") = ""
                    .Item("BlockStatus") = ""
                    .Item("Blocked") = ""
                    .Item("KeyFields") = ""
                    .Item("HDU_PK_ID") = ""
                End With
                Dim DtRdoTmpRow As DataRow
                If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                    DtRdoTmpRow = dsFlds.Tables("TBLOMTASK").NewRow()
                    dsFlds.Tables("TBLOMTASK").Rows.Add(DtRdoTmpRow)
                End If
                ' The TBLOMTASK row is ensured and cleared in the same way as in
                ' FnAssignToDataset.
                Call ProcClearOMTaskDS(dsFlds)
            Catch
                Throw
            End Try
        End Function
        Public Function FnFocusToFirstCtl()
            Try
                ' Whether or not this is a child page, focus goes to TXTUsrName only if that box
                ' is enabled. Otherwise focus is left unchanged.
                If IsChildPage Then
                    If DirectCast(TXTUsrName, TextBox).Enabled Then
                        SetFocus("TXTUsrName")
                    End If
                Else
                    If DirectCast(TXTUsrName, TextBox).Enabled Then
                        SetFocus("TXTUsrName")
                    End If
                End If

            Catch
                Throw
            End Try
        End Function
        Public Function FnEnableParentFrmCtls(ByVal Enabled As Boolean)
            Try

            Catch
                Throw

            End Try
        End Function
        Public Function FnEnableCtls(ByVal Enabled As Boolean)
            Try
                With Me
                    ' Only non-key inputs are toggled here. TXTUsrID is handled by
                    ' FnEnableKeyCtls, and its find control by FnEnableSubKeyCtls.
                    CType(.TXTUsrName, TextBox).Enabled = Enabled
                    CType(.TXTEmpId, TextBox).Enabled = Enabled
                    CType(.TXTBrId, TextBox).Enabled = Enabled
                    .TTDFromDate.Enabled = Enabled
                    .TTDToDate.Enabled = Enabled
                    CType(.TXTDefaultRoleId, TextBox).Enabled = Enabled
                    .CBOBlockStatus.Enabled = Enabled
                    .CHKBlocked.Enabled = Enabled

                End With
            Catch
                Throw

            End Try
        End Function
        Public Function FnEnableParentFrmBtnCtls(ByVal Enabled As Boolean)
            Try
            Catch
                Throw

            End Try
        End Function
        Public Function FnEnableBtnCtls(ByVal Enabled As Boolean)
            Try
            Catch
                Throw

            End Try
        End Function
        Public Function FnEnableParentFrmSubCtls(ByVal Enabled As Boolean)
            Try

            Catch
                Throw

            End Try
        End Function
        Public Function FnEnableSubCtls(ByVal Enabled As Boolean)
            Try

                If Enabled Then
                Else
                End If

            Catch
                Throw
            End Try
        End Function
        Public Function FnEnableParentFrmSubKeyCtls(ByVal Enabled As Boolean)
            Try
            Catch
                Throw
            End Try

        End Function
        Public Function FnEnableSubKeyCtls(ByVal Enabled As Boolean)
            Try
                ' The find control for the user ID is disabled when key entry is off. Its class is
                ' removed before one is added, so exactly one class value remains: "find" when
                ' enabled, "finddisabled" when disabled.
                TTFTXTUsrID.Disabled = Not Enabled
                TTFTXTUsrID.Attributes.Remove("Class")
                If Enabled Then
                    TTFTXTUsrID.Attributes.Add("Class", "find")
                Else
                    TTFTXTUsrID.Attributes.Add("Class", "finddisabled")
                End If

            Catch
                Throw

            End Try
        End Function
        Public Function FnEnableParentFrmKeyCtls(ByVal Enabled As Boolean)
            Try
                'On click of Back button from child grid page parent Key fields should remain disabled. Not needed as the controls can be made invisible directly in the Xsl itself.
            Catch
                Throw

            End Try
        End Function
        Public Function FnEnableKeyCtls(ByVal Enabled As Boolean)
            Try
                ' Only TXTUsrID is toggled, since it is the sole key input on this form.
                TXTUsrID.Enabled = Enabled
                'Here key controls are user entered. If any one of the Key controls also has Find, whether that particular control will be enabled or not has to be catered. Generally, if the ctrl is enabled it is a new record and find cannot be used to fetch the record.

            Catch
                Throw

            End Try
        End Function
        Public Function FnGetOrSetAddDet(ByVal CtlName As String, ByVal TableName As String, ByVal SetXml As Boolean)
            Try
                ' Only the SetXml True path does anything: it copies column CtlName of row 0 into
                ' Hdnxml. CtlName must name a column of the first table, and that column must not
                ' be DBNull, because CType of DBNull to String throws. That is the state right
                ' after FnInitDataset, until FnAssignToDataset or FnClearDataset has run.
                If SetXml Then
                    Hdnxml.Value = CType(dsFlds.Tables(0).Rows(0).Item(CtlName), String)
                End If
            Catch
                Throw
            End Try
        End Function

        Public Function FnShowNonKeyFlds(ByVal ShwNonKeyflds As Boolean, Optional ByVal IsSetFocus As Boolean = True) As Object
            Try
                ' On a child page, all parent-form controls are disabled whatever is requested. On
                ' other pages, parent non-key controls follow ShwNonKeyflds and parent key
                ' controls get its opposite.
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
                ' Non-key and key controls are always set to opposite states. For example, True
                ' enables the detail fields and disables TXTUsrID and its find control, and False
                ' does the reverse.
                FnEnableCtls(ShwNonKeyflds)
                FnEnableSubCtls(ShwNonKeyflds)
                FnEnableKeyCtls(Not ShwNonKeyflds)
                FnEnableSubKeyCtls(Not ShwNonKeyflds)
                ' With focus requested, True sends focus to TXTUsrName and False sends it to
                ' TXTUsrID. In both cases this happens only if that box is enabled.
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
        Public Function FnFocusToFirstKCtl()
            Try
                If IsChildPage Then

                    ' This uses the same rule as FnFocusToFirstCtl, but for TXTUsrID.
                    If DirectCast(TXTUsrID, TextBox).Enabled Then
                        SetFocus("TXTUsrID")
                    End If
                Else

                    If DirectCast(TXTUsrID, TextBox).Enabled Then
                        SetFocus("TXTUsrID")
                    End If
                End If

            Catch
                Throw
            End Try
        End Function

        Public Function FnExecuteValues() As Object
            Dim ArrResult() As String
            Try
                FnAssignToDataset()
                FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
                ' This sends the request through FnSetToDB with blnAllowOverride, exactly as
                ' FnSaveValues does, including the reply handling and FnExecuteTask.
                ArrResult = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
                objXmlMsg.FuncGetXMLString(ArrResult(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
                FnExecuteValues = ArrResult(0)
                FnExecuteTask(False)
            Catch
                Throw
            End Try
        End Function
        Public Function FnUIEventRtnFuncs(ByVal CtlName As String, ByVal EventName As String) As String
            Dim ArrResult() As String
            Try
                FnAssignToDataset()
                FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
                ' The request goes through FnCallFrmUIEvent together with the control name and
                ' event name. The reply is loaded into dsFlds and its element 0 is returned, as in
                ' the other server calls.
                ArrResult = objOMan.FnCallFrmUIEvent(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), CtlName, EventName)
                objXmlMsg.FuncGetXMLString(ArrResult(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
                FnUIEventRtnFuncs = ArrResult(0)
                FnExecuteTask(False)
            Catch
                Throw
            End Try
        End Function
    End Class
End Namespace
