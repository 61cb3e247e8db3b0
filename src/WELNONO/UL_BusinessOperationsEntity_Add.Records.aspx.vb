' Code-behind for a page that adds and edits a business operation master record, together with its
' operation-details and settlement-options grids. FnInitDataset builds the shared dsFlds with one
' blank row per table. Each data call (save, fetch, delete) then follows the same order:
' FnAssignToDataset, stamp evDateTime, serialize ColnEntVar and dsFlds through objXmlMsg, send the
' XML to objOMan, parse the reply back into those same variables, and finally run FnExecuteTask.
' Rows in TBLOMTASK become client-script calls that are registered at startup and kept in
' ViewState. Session and ViewState carry the parent page action and pending toolbar changes across
' postbacks.
#Region "Directives "
Imports System.Data.SqlClient
Imports System.Web
Imports System.Xml
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports WELNONOFRW.FRW.TTXMLMessage
Imports WELNONOFRW.FRW.TTWidgets
Imports SAM = WELNONO.SAM.OM
#End Region
Namespace WELNONO
Partial Class UL_BusinessOperationsEntity_Add
    Inherits System.Web.UI.Page

#Region "Functions "

#Region "Task Groups"

    ''' <summary>
    ''' Builds one client-script line per TBLOMTASK row:
    ''' FnTaskGroupsProp('ctl','enable','visible','readonly','rowhide','clearctl'), each ending in
    ''' CRLF. The flag values are trimmed and lower-cased; the control ID keeps its case. For
    ''' example, a row with CTLID "TXTA" and ENABLE " True " yields
    ''' FnTaskGroupsProp('TXTA','true',...). If no row has a control ID, the result stays Nothing.
    ''' </summary>
    Private Function FnOMTaskGroupsProp(ByVal dsFlds As DataSet) As String
        Try
            ' Upper bound of the row loop; a table with no rows gives -1, so the loop body never
            ' runs.
            Dim DtCount As Integer = dsFlds.Tables("TBLOMTASK").Rows.Count - 1
            Dim RowCount As Integer
            Dim DRow As DataRow
            Dim StrMethod As String
            Dim StrCtlID As String
            Dim StrEnable As String
            Dim StrVisible As String
            Dim StrReadOnly As String
            Dim StrRowhide As String
            Dim StrClearctl As String
            Dim strFocusToCtrl As String
            For RowCount = 0 To DtCount
                DRow = dsFlds.Tables("TBLOMTASK").Rows(RowCount)
                ' Reset so a blank or DBNull CTLID in this row cannot reuse the previous row's ID.
                StrCtlID = ""
                StrCtlID = Trim(FnChkDBNull(DRow("CTLID"), "String"))
                StrEnable = LCase(Trim(FnChkDBNull(DRow("ENABLE"), "String")))
                StrVisible = LCase(Trim(FnChkDBNull(DRow("VISIBLE"), "String")))
                StrReadOnly = LCase(Trim(FnChkDBNull(DRow("READONLY"), "String")))
                StrRowhide = LCase(Trim(FnChkDBNull(DRow("ROWHIDE"), "String")))
                StrClearctl = LCase(Trim(FnChkDBNull(DRow("CLEARCTL"), "String")))
                strFocusToCtrl = Trim(FnChkDBNull(DRow("FOCUSTOCTRL"), "String"))
                ' Rows without a control ID are skipped entirely, so their FOCUSTOCTRL value is
                ' ignored too.
                If StrCtlID <> "" Then
                    StrMethod = StrMethod & "FnTaskGroupsProp('" & StrCtlID & "','" & StrEnable & "','" & StrVisible & "','" & StrReadOnly & "','" & StrRowhide & "','" & StrClearctl & "')" & vbCrLf
                    If strFocusToCtrl <> "" Then
                        ' When several rows name a focus control, each one overwrites the last, so
                        ' the last such row wins. It is kept in ViewState so later postbacks can
                        ' find it.
                        ViewState("FocusToCtrl") = strFocusToCtrl
                        SetFocus(strFocusToCtrl)
                    End If
                End If
                DRow = Nothing
            Next
            Return StrMethod
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Turns the task rows into script and hands it to ProcRegStartOMTask only when the script is
    ''' non-empty. A Nothing result compares equal to "" in VB, so nothing is registered or stored.
    ''' Both branches save the script in ViewState("OMTaskGroup"); the second argument tells
    ''' ProcRegStartOMTask whether the "OMTask" startup key is already registered.
    ''' </summary>
    Private Function FnGetOMTaskGroup(ByVal dsFlds As DataSet)
        Try
            Dim StrSPMtd As String
            StrSPMtd = FnOMTaskGroupsProp(dsFlds)
            If StrSPMtd <> "" Then
                If IsStartupScriptRegistered("OMTask") = False Then
                    ViewState("OMTaskGroup") = StrSPMtd
                    ProcRegStartOMTask(StrSPMtd, False)
                Else
                    ViewState("OMTaskGroup") = StrSPMtd
                    ProcRegStartOMTask(StrSPMtd, True)
                End If
            End If
        Catch
            Throw
        End Try
    End Function

#End Region

#Region "Update Screen Caption Values"

    ''' <summary>
    ''' Looks in xmlDoc for the DETAIL/Table element whose PageCtlName equals StrName and overwrites
    ''' its first PageCtlCaption child with ResValue. The document is changed in place. It returns
    ''' ResValue when a caption was written, otherwise strCaptn unchanged. For example, with StrName
    ''' "LblA", ResValue "Name" and a matching PageCtlCaption, the node becomes "Name" and "Name" is
    ''' returned.
    ''' </summary>
    Private Function FnAsgnCaptn(ByRef xmlDoc As XmlDocument, ByVal strCaptn As String, ByVal StrName As String, ByVal ResValue As String) As String
        Try
            Dim strxpath As String
            Dim CtlNode As XmlNode
            Dim ListOfCtlNode As XmlNodeList
            Dim IsAsgn As Boolean = False
            ' VB compares a string against Nothing as against "", so an empty ResValue is treated
            ' like a missing one and the original caption is kept.
            If ResValue <> Nothing Then
                strxpath = "DETAIL/Table[PageCtlName='" & StrName & "']/PageCtlName"
                CtlNode = xmlDoc.SelectSingleNode(strxpath)
                If IsNothing(CtlNode) = False Then
                    ' Captions are found as siblings of the matched PageCtlName, so the search
                    ' climbs to the parent Table element first.
                    ListOfCtlNode = CtlNode.ParentNode.SelectNodes("PageCtlCaption")
                    If ListOfCtlNode.Count > 0 Then
                        ListOfCtlNode.Item(0).InnerText = ResValue
                        IsAsgn = True
                    End If
                End If
            End If
            If IsAsgn = True Then
                Return ResValue
            Else
                Return strCaptn
            End If
        Catch
            Throw
        End Try
    End Function

#End Region

#Region "Set Value to Controls"

    ''' <summary>
    ''' Copies key/value pairs from evOMSessionValue into Session. The value is a comma-separated
    ''' list of key|value entries; for example "A|1,B|2" sets Session("A")="1" and Session("B")="2".
    ''' Blank entries and entries with a blank key are skipped.
    ''' </summary>
    Private Function FnAssgnSessValFrmOM()
        Try
            If FnRtnColValue("evOMSessionValue") <> "" Then
                Dim CmdParam() As String
                CmdParam = FnSplit(FnRtnColValue("evOMSessionValue"), ",")
                Dim StrCnt As Integer = CmdParam.Length - 1
                Dim I As Integer
                Dim CtlVal() As String
                For I = 0 To StrCnt
                    If CmdParam(I) <> "" Then
                        CtlVal = New String(2) {}
                        CtlVal = FnSplit(CmdParam(I), "|")
                        If CtlVal(0) <> "" Then
                            Session(CtlVal(0)) = CtlVal(1)
                        End If
                    End If
                Next
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Thin wrapper over VB Split with no limit, so every occurrence of Splitter splits the value.
    ''' An empty Value gives a one-element array holding "".
    ''' </summary>
    Private Function FnSplit(ByVal Value As String, ByVal Splitter As String) As String()
        Try
            Dim TmpArr() As String
            TmpArr = Split(Value, Splitter)
            Return TmpArr
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Per-control hook keyed by control ID. Only CBOGLHeadIdCD does anything: its list is refilled
    ''' from the "SAM" purpose. Any other ID falls through with no effect.
    ''' </summary>
    Private Function FnCtlSpecTasks(ByVal CtlID As String)
        Try
            Select Case CtlID
                Case "CBOGLHeadIdCD"
                    FnFillcombo(CBOGLHeadIdCD, "SAM")
            End Select
        Catch
            Throw
        End Try
    End Function

#End Region

#Region "Records Modify Status"

    ''' <summary>
    ''' Parks or restores a pending toolbar change held in HdnDynTlBrChange, whose text before the
    ''' first "#" is a toolbar action. On the normal path, a change for an action other than the
    ''' current ToolTxt is moved into ViewState("DynTlBar") and the hidden field is cleared. On the
    ''' error path, a parked change whose action matches ToolTxt is put back into the hidden field
    ''' and the ViewState copy is cleared. For example, "M#x" with ToolTxt "Z" is parked, then
    ''' restored on an error pass once ToolTxt is "M".
    ''' </summary>
    Private Function FnRecModifyStatus(Optional ByVal IsFrmErrMsg As Boolean = False)
        Try
            If IsFrmErrMsg = False Then
                If HdnDynTlBrChange.Value <> "" Then
                    Dim TmpVal() As String = Split(HdnDynTlBrChange.Value, "#")
                    If TmpVal(0) <> ToolTxt.Value Then
                        ViewState("DynTlBar") = HdnDynTlBrChange.Value
                        HdnDynTlBrChange.Value = ""
                    End If
                End If
            Else
                If ViewState("DynTlBar") <> "" Then
                    Dim TmpVal() As String = Split(ViewState("DynTlBar"), "#")
                    If TmpVal(0) = ToolTxt.Value Then
                        HdnDynTlBrChange.Value = ViewState("DynTlBar")
                        ViewState("DynTlBar") = ""
                    End If
                End If
            End If
        Catch
            Throw
        End Try
    End Function

#End Region

    ''' <summary>
    ''' Refills a drop-down list from the list service for strPurpose while keeping the user's
    ''' choice. The selected value is captured before the items are cleared, then reselected if it
    ''' still exists. The list always starts with a "&lt;Select&gt;" item whose value is "". An
    ''' empty result leaves only that placeholder.
    ''' </summary>
    Private Function FnFillcombo(ByVal ctrlName As DropDownList, ByVal strPurpose As String) As Object
        Try
            Dim dsTpolList As DataSet
            Dim CurRow As Integer
            Dim TotRowCount As Integer
            Dim SelTxt As String = "<Select>"
            Dim SelVal As String = ""
            ' The timestamp is written before serializing, so the list request carries the current
            ' date and time.
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            ' The request sends the whole page state, ColnEntVar and dsFlds, so the service can
            ' filter the list by the values already entered.
            dsTpolList = objTdll.FnXMLToDS(objOMan.FnRtnListItem(strPurpose, objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg)))
            If IsNothing(ctrlName.SelectedItem) = False Then
                SelTxt = ctrlName.SelectedItem.Text
                SelVal = ctrlName.SelectedItem.Value
            End If
            ctrlName.Items.Clear()
            ctrlName.Items.Add(New ListItem("<Select>", ""))
            Dim TblPolList As DataTable
            If dsTpolList.Tables.Count > 0 Then
                TblPolList = dsTpolList.Tables(0)
                If TblPolList.Rows.Count > 0 Then
                    TotRowCount = TblPolList.Rows.Count - 1
                    For CurRow = 0 To TotRowCount
                        ' With two or more columns, column 0 is the display text and column 1 the
                        ' value; with a single column, column 0 serves as both.
                        If TblPolList.Columns.Count > 1 Then
                            ctrlName.Items.Add(New ListItem(TblPolList.Rows(CurRow)(0), TblPolList.Rows(CurRow)(1)))
                        Else
                            ctrlName.Items.Add(New ListItem(TblPolList.Rows(CurRow)(0), TblPolList.Rows(CurRow)(0)))
                        End If
                    Next
                End If
                TblPolList = Nothing
            End If
            ' A previous value of "" matches the placeholder, so a combo that had nothing chosen
            ' returns to "<Select>".
            Dim SelItem As ListItem = ctrlName.Items.FindByValue(FnChkDBNull(SelVal, "String"))
            If IsNothing(SelItem) = False Then
                SelItem.Selected = True
            End If
        Catch
            Throw
        End Try
    End Function

#End Region

#Region "Page Events "

    ''' <summary>
    ''' Reads key fields passed as one string split on StrSeperator. Part 3, if present, is the
    ''' operation ID. Part 2 is the toolbar action: "C" stores "C" in ToolTxt but runs action "M";
    ''' an empty part becomes "Z"; any other value runs as given. For example, the parts
    ''' {a,b,C,OP01} set TXTOprtnId to "OP01", ToolTxt to "C", and run "M". With fewer than three
    ''' parts, ToolTxt is set to "Z" without running a toolbar action.
    ''' </summary>
    Public Function ProcRetKeyFldValFrmSes(ByVal KeyWords As String)
        Try
            Dim CmdParam() As String
            CmdParam = Split(KeyWords, StrSeperator)
            Dim I As Integer
            Dim StrCnt As Integer = CmdParam.Length - 1
            Dim StrCmdVal As String

            ' Only index 3 is handled, so this loop acts as "if a fourth part exists"; parts
            ' beyond it are ignored.
            For I = 3 To StrCnt
                Select Case I
                    Case 3
                        TXTOprtnId.Text = CmdParam(3).ToString()
                End Select
            Next
            If (CmdParam.Length > 2) Then
                StrCmdVal = CmdParam(2)
                If StrCmdVal = "C" Then
                    ToolTxt.Value = CmdParam(2)
                    FnToolbarActions("M", True)
                ElseIf StrCmdVal = "" Then
                    ToolTxt.Value = "Z"
                    FnToolbarActions("Z", True)
                Else
                    ToolTxt.Value = CmdParam(2)
                    FnToolbarActions(ToolTxt.Value, True)
                End If
            Else
                ToolTxt.Value = "Z"
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Saves the first character of the operation tag as Session("ParentPgAction").
    ''' ViewState("OprtnTagTemp") is used when set, otherwise evOprtnTag, and a leading "G" is
    ''' stored as "N". For example, "GX" gives "N" and "M1" gives "M".
    ''' </summary>
    Public Function FnAsgnSessionVar()
        Try
            'Session Variable is assigned to Local variable for Future use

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

        Catch
            Throw

        End Try
    End Function

    ''' <summary>
    ''' Undoes FnAsgnSessionVar by restoring ToolTxt from the saved parent action. ToolTxt must be
    ''' set first, because evOprtnTag is copied from it before the dataset is refreshed.
    ''' </summary>
    Public Function FnRetSessionVar()
        Try
            'The Old Value in the Session Var is retored after END

            ToolTxt.Value = Session("ParentPgAction")
            Call FnChangeColValues("evOprtnTag", ToolTxt.Value, False)
            Call FnAssignToDataset()
        Catch
            Throw

        End Try
    End Function

    ''' <summary>
    ''' Save round trip. The reply array holds the status in element 0, which is returned, and the
    ''' result XML in element 1, which is parsed back into ColnEntVar and dsFlds, with errors going
    ''' to StrRtnErrMsg. blnAllowOverride goes with the request. FnExecuteTask runs last so it sees
    ''' the values the server returned.
    ''' </summary>
    Public Function FnSaveValues()
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)

            ' The timestamp must be set after FnAssignToDataset and before serializing, so the
            ' request carries the current time.
            Dim arrResult() As String = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            'Transformation of Info back to the class variables
            objXmlMsg.FuncGetXMLString(arrResult(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnSaveValues = arrResult(0)

            FnExecuteTask(False)
        Catch
            Throw

        End Try
    End Function

    ''' <summary>
    ''' Fetch round trip in the same order as FnSaveValues, using FnFetchFrmDB and no override flag.
    ''' </summary>
    Public Function FnRetValues() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)

            Dim arrResult() As String = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg))
            'Transformation of Info back to the class variables
            objXmlMsg.FuncGetXMLString(arrResult(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnRetValues = arrResult(0)

            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Its body is identical to FnRetValues, so any difference in what is fetched comes only from
    ''' the state already held in ColnEntVar and dsFlds.
    ''' </summary>
    Public Function FnGetUnauthorised() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)

            Dim arrResult() As String = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg))
            'Transformation of Info back to the class variables
            objXmlMsg.FuncGetXMLString(arrResult(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetUnauthorised = arrResult(0)

            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Same request as FnRetValues; the records returned depend only on the current ColnEntVar and
    ''' dsFlds values.
    ''' </summary>
    Public Function FnGetHistoryValues() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)

            Dim arrResult() As String = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg))
            'Transformation of Info back to the class variables
            objXmlMsg.FuncGetXMLString(arrResult(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetHistoryValues = arrResult(0)

            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Same request as FnRetValues; the records returned depend only on the current ColnEntVar and
    ''' dsFlds values.
    ''' </summary>
    Public Function FnGetDraftValues() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)

            Dim arrResult() As String = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg))
            'Transformation of Info back to the class variables
            objXmlMsg.FuncGetXMLString(arrResult(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetDraftValues = arrResult(0)

            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Delete round trip through FnDeleteFrmDB. As with the others, the reply's element 1 is parsed
    ''' back into the page state and element 0 is returned.
    ''' </summary>
    Public Function FnDeleteValues() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)

            Dim arrResult() As String = objOMan.FnDeleteFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg))
            'Transformation of Info back to the class variables
            objXmlMsg.FuncGetXMLString(arrResult(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnDeleteValues = arrResult(0)

            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

#End Region

#Region "Dataset Initialise"

    ''' <summary>
    ''' Rebuilds dsFlds from scratch with six tables: the master, grid control data, operation
    ''' details, settlement options, control defaults, and OM task flags. Each table gets one row.
    ''' DataSetName "DETAIL" becomes the root element when the dataset is written as XML.
    ''' </summary>
    Public Function FnInitDataset()
        Try
            Dim dRow As DataRow
            Dim dColumns As DataColumnCollection

            dsFlds = New DataSet
            dsFlds.DataSetName = "DETAIL"

            '''###Table - 0###

            dsFlds.Tables.Add("SAM_tBusnsOprtnMst")

            ' The row is added before the columns exist, so each column added later holds DBNull
            ' in that row until values are assigned.
            dRow = dsFlds.Tables("SAM_tBusnsOprtnMst").NewRow()
            dsFlds.Tables("SAM_tBusnsOprtnMst").Rows.Add(dRow)

            dColumns = dsFlds.Tables("SAM_tBusnsOprtnMst").Columns
            With dColumns
                .Add("OprtnId", Type.GetType("System.String"))
                .Add("DPrdID", Type.GetType("System.String"))
                .Add("PrdID", Type.GetType("System.String"))
                .Add("OprtnName", Type.GetType("System.String"))
                .Add("DOprtnTypeID", Type.GetType("System.String"))
                .Add("OprtnTypeID", Type.GetType("System.String"))
                .Add("OprtnType", Type.GetType("System.String"))
            End With

            ''''###Table - 1###

            dsFlds.Tables.Add("TBLCONTROL")

            dRow = dsFlds.Tables("TBLCONTROL").NewRow()
            dsFlds.Tables("TBLCONTROL").Rows.Add(dRow)

            dColumns = dsFlds.Tables("TBLCONTROL").Columns
            With dColumns
                .Add("OperationDetails_GrdXml", Type.GetType("System.String"))
                .Add("OperationDetails_TotXml", Type.GetType("System.String"))
                .Add("OperationDetails_DelRows", Type.GetType("System.String"))
                ' The grid record counts are the only Int32 columns; every other field is carried
                ' as a string.
                .Add("OperationDetails_GridRecCnt", Type.GetType("System.Int32"))
                .Add("OptnID", Type.GetType("System.String"))
                .Add("SettlementDetails_GrdXml", Type.GetType("System.String"))
                .Add("SettlementDetails_TotXml", Type.GetType("System.String"))
                .Add("SettlementDetails_DelRows", Type.GetType("System.String"))
                .Add("SettlementDetails_GridRecCnt", Type.GetType("System.Int32"))
                .Add("SetlmntID", Type.GetType("System.String"))
                .Add("BrId", Type.GetType("System.String"))

            End With

            ''''###Table - 2###

            dsFlds.Tables.Add("SAM_tBusnsOprtnDetls")

            dRow = dsFlds.Tables("SAM_tBusnsOprtnDetls").NewRow()
            dsFlds.Tables("SAM_tBusnsOprtnDetls").Rows.Add(dRow)

            dColumns = dsFlds.Tables("SAM_tBusnsOprtnDetls").Columns
            With dColumns
                .Add("OptnID", Type.GetType("System.String"))
                .Add("GLHeadId", Type.GetType("System.String"))
                .Add("GLHeadName", Type.GetType("System.String"))
                .Add("GLHeadIdCD", Type.GetType("System.String"))
                .Add("SeqNo", Type.GetType("System.String"))
                .Add("OptnTypeId", Type.GetType("System.String"))
                .Add("OptnType", Type.GetType("System.String"))
                .Add("WaiveAllowed", Type.GetType("System.String"))
                .Add("Default", Type.GetType("System.String"))
                .Add("MainHead", Type.GetType("System.String"))
            End With

            ''''###Table - 3###

            dsFlds.Tables.Add("SAM_tBusnsSetlmntOptns")

            dRow = dsFlds.Tables("SAM_tBusnsSetlmntOptns").NewRow()
            dsFlds.Tables("SAM_tBusnsSetlmntOptns").Rows.Add(dRow)

            dColumns = dsFlds.Tables("SAM_tBusnsSetlmntOptns").Columns
            With dColumns
                .Add("SetlmntId", Type.GetType("System.String"))
                .Add("SetlmntName", Type.GetType("System.String"))
                .Add("SNo", Type.GetType("System.String"))
                ' Settlement columns that share a name with the operation-details table carry the
                ' _SAM_tBusnsSetlmntOptns suffix, so each field name stays distinct across tables.
                .Add("GLHeadId_SAM_tBusnsSetlmntOptns", Type.GetType("System.String"))
                .Add("GLHeadIdCD_SAM_tBusnsSetlmntOptns", Type.GetType("System.String"))
                .Add("GLHeadGrp", Type.GetType("System.String"))
                .Add("IDHId", Type.GetType("System.String"))
                .Add("VchType", Type.GetType("System.String"))
                .Add("WaiveAllowed_SAM_tBusnsSetlmntOptns", Type.GetType("System.String"))
                .Add("Default_SAM_tBusnsSetlmntOptns", Type.GetType("System.String"))
                .Add("HOApprvYN", Type.GetType("System.String"))
            End With

            ''''###Table - 4###

            dsFlds.Tables.Add("TBLCONTROLDEF")

            dRow = dsFlds.Tables("TBLCONTROLDEF").NewRow()
            dsFlds.Tables("TBLCONTROLDEF").Rows.Add(dRow)

            dColumns = dsFlds.Tables("TBLCONTROLDEF").Columns
            With dColumns
                .Add("HDU_PK_ID", Type.GetType("System.String"))
            End With

            ''''###Table - 5###

            dsFlds.Tables.Add("TBLOMTASK")

            ' The default task row has a DBNull CTLID, so FnOMTaskGroupsProp skips it and a fresh
            ' dataset produces no task script.
            dRow = dsFlds.Tables("TBLOMTASK").NewRow()
            dsFlds.Tables("TBLOMTASK").Rows.Add(dRow)

            dColumns = dsFlds.Tables("TBLOMTASK").Columns
            With dColumns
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

#End Region

End Class
End Namespace
