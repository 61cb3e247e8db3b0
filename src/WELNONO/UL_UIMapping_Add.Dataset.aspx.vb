' Binds the page's form controls to a DataSet of single-row tables and sends that data to a
' server-side object for saving, fetching or deleting. FnInitDataset builds the tables in dsFlds,
' FnAssignToDataset copies control values into row 0 of each table, and FnRetriveFromDs copies
' them back into the controls. Each data operation refreshes dsFlds from the screen, stamps the
' evDateTime column, and turns ColnEntVar and dsFlds into an XML string through objXmlMsg. It
' passes that string to objOMan, merges the returned XML back into the same two objects, and then
' runs FnExecuteTask(False). Session("ParentPgAction") carries the first letter of the operation
' tag between this page and a parent page.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports TableOperations
Imports System.Web.Services

Namespace WELNONO
Partial Public Class UL_UIMapping_Add
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Stores one letter of the operation tag in Session("ParentPgAction"). The ViewState copy of
    ''' the tag wins over the evOprtnTag column when it is present. A tag that starts with "G" is
    ''' stored as "N", and any other tag keeps its own first letter, so "G1" gives "N" and "E1"
    ''' gives "E".
    ''' </summary>
    Function FnAsgnSessionVar() As Object
        Try
            ' ViewState returns an Object, so VB's late-bound comparison with Nothing treats an
            ' empty string like a missing value. An empty ViewState tag therefore falls through to
            ' the evOprtnTag column.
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
    ''' Reverses FnAsgnSessionVar. The session letter goes into the ToolTxt control and the
    ''' evOprtnTag column. dsFlds is then rebuilt from the controls, so the tag and the screen
    ''' values match before the next server call.
    ''' </summary>
    Function FnRetSessionVar()
        Try
            ToolTxt.Value = Session("ParentPgAction")
            FnChangeColValues("evOprtnTag", ToolTxt.Value, False)
            FnAssignToDataset()
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Saves the screen through objOMan.FnSetToDB. The steps follow the order shared by every data
    ''' function in this class: refresh dsFlds, stamp the time, serialize, call the server, merge
    ''' the reply, run tasks.
    ''' </summary>
    Function FnSaveValues() As Object
        Try
            ' This must run before serialization, or the XML would carry whatever dsFlds held from
            ' the last reply instead of the current input.
            FnAssignToDataset()
            ' The stamp is the date in Global_asax.DateFormat, two spaces, and TimeSpan.ToString
            ' of the time of day. At 14:05:09.5 the time part is "14:05:09.5000000".
            FnChangeColValues("evDateTime", (Format(Now.Date, Global_asax.DateFormat) + "  " + (Now.TimeOfDay.ToString)), False)

            ' The server returns a string array. Element 0 becomes the function's result and
            ' element 1 is the XML merged back below. blnAllowOverride is passed only on save.
            Dim dsTemp As String() = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            ' The reply overwrites ColnEntVar and dsFlds, so any later FnRetriveFromDs shows what
            ' the server sent back, not what the user typed.
            objXmlMsg.FuncGetXMLString(dsTemp(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnSaveValues = dsTemp(0)

            ' Runs only after the reply has been merged, so task handling sees the server's
            ' values.
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Fetches data through FnFetchFrmDB and returns element 0 of the reply. Unlike save, no
    ''' override flag is passed.
    ''' </summary>
    Function FnRetValues() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", (Format(Now.Date, Global_asax.DateFormat) + "  " + (Now.TimeOfDay.ToString)), False)

            ' The request XML is built from the same ColnEntVar and dsFlds state as in every other
            ' data function. Only the objOMan method differs.
            Dim dsTemp As String() = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg))
            objXmlMsg.FuncGetXMLString(dsTemp(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnRetValues = dsTemp(0)

            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' The body is the same as FnRetValues. Any difference in what comes back depends only on the
    ''' state already held in ColnEntVar and dsFlds, such as evOprtnTag, at the time of the call.
    ''' </summary>
    Function FnGetUnauthorised() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", (Format(Now.Date, Global_asax.DateFormat) + "  " + (Now.TimeOfDay.ToString)), False)

            Dim dsTemp As String() = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg))
            objXmlMsg.FuncGetXMLString(dsTemp(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetUnauthorised = dsTemp(0)

            FnExecuteTask(False)
        Catch
            Throw
        End Try

    End Function

    ''' <summary>
    ''' The body is the same as FnRetValues. The server request differs only through the values
    ''' already set in ColnEntVar and dsFlds before the call.
    ''' </summary>
    Function FnGetHistoryValues() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", (Format(Now.Date, Global_asax.DateFormat) + "  " + (Now.TimeOfDay.ToString)), False)

            Dim dsTemp As String() = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg))
            objXmlMsg.FuncGetXMLString(dsTemp(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetHistoryValues = dsTemp(0)

            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' The body is the same as FnRetValues. Which records are returned depends only on the column
    ''' and control state present when it is called.
    ''' </summary>
    Function FnGetDraftValues() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", (Format(Now.Date, Global_asax.DateFormat) + "  " + (Now.TimeOfDay.ToString)), False)

            Dim dsTemp As String() = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg))
            objXmlMsg.FuncGetXMLString(dsTemp(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetDraftValues = dsTemp(0)

            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Sends the current screen data to FnDeleteFrmDB and merges the reply, as the other data
    ''' functions do. The deleted key therefore comes from the controls copied in by
    ''' FnAssignToDataset.
    ''' </summary>
    Function FnDeleteValues() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", (Format(Now.Date, Global_asax.DateFormat) + "  " + (Now.TimeOfDay.ToString)), False)

            Dim dsTemp As String() = objOMan.FnDeleteFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg))
            objXmlMsg.FuncGetXMLString(dsTemp(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnDeleteValues = dsTemp(0)

            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Replaces dsFlds with a new DataSet named "DETAIL". Each table gets exactly one empty row,
    ''' and the other methods read and write only that first row.
    ''' </summary>
    Function FnInitDataset()
        Try
            Dim dsDbHorCol As DataColumnCollection
            Dim drow As DataRow
            dsFlds = New DataSet
            dsFlds.DataSetName = "DETAIL"

            ' The row is added before the columns are defined. Columns added afterwards give the
            ' existing row DBNull values, which FnRetriveFromDs handles through FnChkDBNull.
            dsFlds.Tables.Add("SAM_tBusnsOprtnUIMapng")
            drow = dsFlds.Tables("SAM_tBusnsOprtnUIMapng").NewRow()
            dsFlds.Tables("SAM_tBusnsOprtnUIMapng").Rows.Add(drow)
            dsDbHorCol = dsFlds.Tables("SAM_tBusnsOprtnUIMapng").Columns
            With dsDbHorCol
                .Add("DScrId", Type.GetType("System.String"))
                .Add("ScrId", Type.GetType("System.String"))
                .Add("ShowApprop", Type.GetType("System.String"))
                .Add("WOAcct", Type.GetType("System.String"))
                .Add("ChlnPrnt", Type.GetType("System.String"))
                .Add("AutoCr", Type.GetType("System.String"))
            End With

            ' TBLCONTROL holds the grid's serialized state and a hidden branch value rather than a
            ' database table's fields. It is still filled and read the same way as the other
            ' tables.
            dsFlds.Tables.Add("TBLCONTROL")
            drow = dsFlds.Tables("TBLCONTROL").NewRow()
            dsFlds.Tables("TBLCONTROL").Rows.Add(drow)
            dsDbHorCol = dsFlds.Tables("TBLCONTROL").Columns
            With dsDbHorCol
                .Add("Details_GrdXml", Type.GetType("System.String"))
                .Add("Details_TotXml", Type.GetType("System.String"))
                .Add("Details_DelRows", Type.GetType("System.String"))
                ' This is the only Int32 column. FnRetriveFromDs passes the "Int32" type hint for
                ' it and casts the result to Integer.
                .Add("Details_GridRecCnt", Type.GetType("System.Int32"))
                .Add("OpBrId", Type.GetType("System.String"))
            End With


            dsFlds.Tables.Add("SAM_tUIMapping")
            drow = dsFlds.Tables("SAM_tUIMapping").NewRow()
            dsFlds.Tables("SAM_tUIMapping").Rows.Add(drow)
            dsDbHorCol = dsFlds.Tables("SAM_tUIMapping").Columns
            With dsDbHorCol
                .Add("Pk_Id", Type.GetType("System.String"))
            End With


            dsFlds.Tables.Add("SAM_tBusnsOprtnMst")
            drow = dsFlds.Tables("SAM_tBusnsOprtnMst").NewRow()
            dsFlds.Tables("SAM_tBusnsOprtnMst").Rows.Add(drow)
            dsDbHorCol = dsFlds.Tables("SAM_tBusnsOprtnMst").Columns
            With dsDbHorCol
                .Add("OprtnId", Type.GetType("System.String"))
                .Add("OprtnName", Type.GetType("System.String"))
            End With


            dsFlds.Tables.Add("SAM_tBusnsOprtnDetls")
            drow = dsFlds.Tables("SAM_tBusnsOprtnDetls").NewRow()
            dsFlds.Tables("SAM_tBusnsOprtnDetls").Rows.Add(drow)
            dsDbHorCol = dsFlds.Tables("SAM_tBusnsOprtnDetls").Columns
            With dsDbHorCol
                .Add("OptnID", Type.GetType("System.String"))
                .Add("GLHeadName", Type.GetType("System.String"))
            End With


            dsFlds.Tables.Add("SAM_tBusnsSetlmntOptns")
            drow = dsFlds.Tables("SAM_tBusnsSetlmntOptns").NewRow()
            dsFlds.Tables("SAM_tBusnsSetlmntOptns").Rows.Add(drow)
            dsDbHorCol = dsFlds.Tables("SAM_tBusnsSetlmntOptns").Columns
            With dsDbHorCol
                .Add("SetlmntId", Type.GetType("System.String"))
                .Add("SetlmntGlHeadName", Type.GetType("System.String"))
            End With


            ' TBLCONTROLDEF carries the HDN_HDU_PK_ID hidden value through the same one-row
            ' pattern.
            dsFlds.Tables.Add("TBLCONTROLDEF")
            drow = dsFlds.Tables("TBLCONTROLDEF").NewRow()
            dsFlds.Tables("TBLCONTROLDEF").Rows.Add(drow)
            dsDbHorCol = dsFlds.Tables("TBLCONTROLDEF").Columns
            With dsDbHorCol
                .Add("HDU_PK_ID", Type.GetType("System.String"))
            End With


            ' TBLOMTASK holds one value per control attribute. It is not filled from controls
            ' here; ProcClearOMTaskDS and FnGetOMTaskGroup work on it.
            dsFlds.Tables.Add("TBLOMTASK")
            drow = dsFlds.Tables("TBLOMTASK").NewRow()
            dsFlds.Tables("TBLOMTASK").Rows.Add(drow)
            dsDbHorCol = dsFlds.Tables("TBLOMTASK").Columns
            With dsDbHorCol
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

    ''' <summary>
    ''' Copies every bound control into row 0 of its table. The merged server reply may leave a
    ''' table with no rows, so each block first adds an empty row.
    ''' </summary>
    Function FnAssignToDataset() As Object
        Try
            Dim dr As DataRow
            ' Without this guard, Rows(0) would throw on an empty table.
            If dsFlds.Tables("SAM_tBusnsOprtnUIMapng").Rows.Count <= 0 Then
                dr = dsFlds.Tables("SAM_tBusnsOprtnUIMapng").NewRow()
                dsFlds.Tables("SAM_tBusnsOprtnUIMapng").Rows.Add(dr)
            End If
            With dsFlds.Tables("SAM_tBusnsOprtnUIMapng").Rows(0)
                .Item("DScrId") = CType(DTXTScrId.Text.ToString(), String)
                .Item("ScrId") = CType(TXTScrId.Text.ToString(), String)
                ' Checkbox states go through FnRtnBlnValue, and FnRetriveFromDs reads them back
                ' with FnSetBlnValue, so both directions must use the same string form.
                .Item("ShowApprop") = FnRtnBlnValue(CHKShowApprop)
                .Item("WOAcct") = FnRtnBlnValue(CHKWOAcct)
                .Item("ChlnPrnt") = FnRtnBlnValue(CHKChlnPrnt)
                .Item("AutoCr") = FnRtnBlnValue(CHKAutoCr)
            End With

            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                dr = dsFlds.Tables("TBLCONTROL").NewRow()
                dsFlds.Tables("TBLCONTROL").Rows.Add(dr)
            End If
            With dsFlds.Tables("TBLCONTROL").Rows(0)
                ' The grid's content, totals, deleted rows and record count travel as strings and
                ' a count inside TBLCONTROL, so the grid round-trips with the rest of the form.
                .Item("Details_GrdXml") = CType(GRDDetails.GetGridXml, String)
                .Item("Details_TotXml") = CType(GRDDetails.GetTotXml, String)
                .Item("Details_DelRows") = CType(GRDDetails.GetDelRows, String)
                .Item("Details_GridRecCnt") = GRDDetails.GetRecCnt
                .Item("OpBrId") = CType(HDNOpBrId.Value.ToString(), String)
            End With

            If dsFlds.Tables("SAM_tUIMapping").Rows.Count <= 0 Then
                dr = dsFlds.Tables("SAM_tUIMapping").NewRow()
                dsFlds.Tables("SAM_tUIMapping").Rows.Add(dr)
            End If
            With dsFlds.Tables("SAM_tUIMapping").Rows(0)
                .Item("Pk_Id") = CType(HDNPk_Id.Value.ToString(), String)
            End With

            If dsFlds.Tables("SAM_tBusnsOprtnMst").Rows.Count <= 0 Then
                dr = dsFlds.Tables("SAM_tBusnsOprtnMst").NewRow()
                dsFlds.Tables("SAM_tBusnsOprtnMst").Rows.Add(dr)
            End If
            With dsFlds.Tables("SAM_tBusnsOprtnMst").Rows(0)
                .Item("OprtnId") = CType(TXTOprtnId.Text.ToString(), String)
                .Item("OprtnName") = CType(TXTOprtnName.Text.ToString(), String)
            End With

            If dsFlds.Tables("SAM_tBusnsOprtnDetls").Rows.Count <= 0 Then
                dr = dsFlds.Tables("SAM_tBusnsOprtnDetls").NewRow()
                dsFlds.Tables("SAM_tBusnsOprtnDetls").Rows.Add(dr)
            End If
            With dsFlds.Tables("SAM_tBusnsOprtnDetls").Rows(0)
                .Item("OptnID") = CType(TXTOptnID.Text.ToString(), String)
                .Item("GLHeadName") = CType(TXTGLHeadName.Text.ToString(), String)
            End With

            If dsFlds.Tables("SAM_tBusnsSetlmntOptns").Rows.Count <= 0 Then
                dr = dsFlds.Tables("SAM_tBusnsSetlmntOptns").NewRow()
                dsFlds.Tables("SAM_tBusnsSetlmntOptns").Rows.Add(dr)
            End If
            With dsFlds.Tables("SAM_tBusnsSetlmntOptns").Rows(0)
                .Item("SetlmntId") = CType(TXTSetlmntId.Text.ToString(), String)
                .Item("SetlmntGlHeadName") = CType(TXTSetlmntGlHeadName.Text.ToString(), String)
            End With

            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                dr = dsFlds.Tables("TBLCONTROLDEF").NewRow()
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(dr)
            End If
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                .Item("HDU_PK_ID") = CType(HDN_HDU_PK_ID.Value.ToString(), String)
            End With

            ' TBLOMTASK only gets a row to exist. Its contents are reset by ProcClearOMTaskDS
            ' rather than taken from controls.
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                dr = dsFlds.Tables("TBLOMTASK").NewRow()
                dsFlds.Tables("TBLOMTASK").Rows.Add(dr)
            End If

            ProcClearOMTaskDS(dsFlds)

        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Fills the controls from dsFlds, normally right after a server reply has been merged. The
    ''' status labels come from ColnEntVar columns, and each field comes from row 0 of its table.
    ''' </summary>
    Function FnRetriveFromDs()
        Try
            ' These labels are filled from the columns here but are never cleared by FnClearCtls.
            sbRecStatus.InnerText = FnRtnColValue("evRecStatus")
            sbRecModifiedStatus.InnerText = FnRtnColValue("evRecModifiedStatus")
            sbModifiedBy.InnerText = FnRtnColValue("evModifiedBy")
            sbModifiedDate.InnerText = FnRtnColValue("evModifiedDate")

            Dim dr As DataRow

            ' A missing row is created here so the reads below get DBNull, which FnChkDBNull
            ' handles, rather than an index error.
            If dsFlds.Tables("SAM_tBusnsOprtnUIMapng").Rows.Count <= 0 Then
                dr = dsFlds.Tables("SAM_tBusnsOprtnUIMapng").NewRow()
                dsFlds.Tables("SAM_tBusnsOprtnUIMapng").Rows.Add(dr)
            End If
            With dsFlds.Tables("SAM_tBusnsOprtnUIMapng").Rows(0)
                ' FnChkDBNull receives the expected type name, so a DBNull field is handled by
                ' that function before the cast to String.
                DTXTScrId.Text = CType(FnChkDBNull(.Item("DScrId"), "String"), String)
                TXTScrId.Text = CType(FnChkDBNull(.Item("ScrId"), "String"), String)
                FnSetBlnValue(CHKShowApprop, FnChkDBNull(.Item("ShowApprop"), "String"))
                FnSetBlnValue(CHKWOAcct, FnChkDBNull(.Item("WOAcct"), "String"))
                FnSetBlnValue(CHKChlnPrnt, FnChkDBNull(.Item("ChlnPrnt"), "String"))
                FnSetBlnValue(CHKAutoCr, FnChkDBNull(.Item("AutoCr"), "String"))
            End With

            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                dr = dsFlds.Tables("TBLCONTROL").NewRow()
                dsFlds.Tables("TBLCONTROL").Rows.Add(dr)
            End If
            With dsFlds.Tables("TBLCONTROL").Rows(0)
                GRDDetails.GetGridXml = CType(FnChkDBNull(.Item("Details_GrdXml"), "String"), String)
                GRDDetails.GetTotXml = CType(FnChkDBNull(.Item("Details_TotXml"), "String"), String)
                GRDDetails.GetDelRows = CType(FnChkDBNull(.Item("Details_DelRows"), "String"), String)
                ' The "Int32" hint matches the column type set in FnInitDataset, so a DBNull
                ' record count is handled before the Integer cast.
                GRDDetails.GetRecCnt = CType(FnChkDBNull(.Item("Details_GridRecCnt"), "Int32"), Integer)
                HDNOpBrId.Value = CType(FnChkDBNull(.Item("OpBrId"), "String"), String)
            End With

            If dsFlds.Tables("SAM_tUIMapping").Rows.Count <= 0 Then
                dr = dsFlds.Tables("SAM_tUIMapping").NewRow()
                dsFlds.Tables("SAM_tUIMapping").Rows.Add(dr)
            End If
            With dsFlds.Tables("SAM_tUIMapping").Rows(0)
                HDNPk_Id.Value = CType(FnChkDBNull(.Item("Pk_Id"), "String"), String)
            End With

            If dsFlds.Tables("SAM_tBusnsOprtnMst").Rows.Count <= 0 Then
                dr = dsFlds.Tables("SAM_tBusnsOprtnMst").NewRow()
                dsFlds.Tables("SAM_tBusnsOprtnMst").Rows.Add(dr)
            End If
            With dsFlds.Tables("SAM_tBusnsOprtnMst").Rows(0)
                TXTOprtnId.Text = CType(FnChkDBNull(.Item("OprtnId"), "String"), String)
                TXTOprtnName.Text = CType(FnChkDBNull(.Item("OprtnName"), "String"), String)
            End With

            If dsFlds.Tables("SAM_tBusnsOprtnDetls").Rows.Count <= 0 Then
                dr = dsFlds.Tables("SAM_tBusnsOprtnDetls").NewRow()
                dsFlds.Tables("SAM_tBusnsOprtnDetls").Rows.Add(dr)
            End If
            With dsFlds.Tables("SAM_tBusnsOprtnDetls").Rows(0)
                TXTOptnID.Text = CType(FnChkDBNull(.Item("OptnID"), "String"), String)
                TXTGLHeadName.Text = CType(FnChkDBNull(.Item("GLHeadName"), "String"), String)
            End With

            If dsFlds.Tables("SAM_tBusnsSetlmntOptns").Rows.Count <= 0 Then
                dr = dsFlds.Tables("SAM_tBusnsSetlmntOptns").NewRow()
                dsFlds.Tables("SAM_tBusnsSetlmntOptns").Rows.Add(dr)
            End If
            With dsFlds.Tables("SAM_tBusnsSetlmntOptns").Rows(0)
                TXTSetlmntId.Text = CType(FnChkDBNull(.Item("SetlmntId"), "String"), String)
                TXTSetlmntGlHeadName.Text = CType(FnChkDBNull(.Item("SetlmntGlHeadName"), "String"), String)
            End With

            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                dr = dsFlds.Tables("TBLCONTROLDEF").NewRow()
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(dr)
            End If
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                HDN_HDU_PK_ID.Value = CType(FnChkDBNull(.Item("HDU_PK_ID"), "String"), String)
            End With

            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                dr = dsFlds.Tables("TBLOMTASK").NewRow()
                dsFlds.Tables("TBLOMTASK").Rows.Add(dr)
            End If

            ' Runs last, after every control has its value, so the task data applies to a fully
            ' loaded screen.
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
    ''' Resets every non-key field: checkboxes to "False", the grid, the hidden values and the text
    ''' boxes. DTXTScrId and TXTScrId are left alone; FnClearKeyCtls resets those.
    ''' </summary>
    Function FnClearCtls() As Object
        Try
            FnSetBlnValue(CHKShowApprop, "False")
            FnSetBlnValue(CHKWOAcct, "False")

            ' The grid clears itself, so its XML, totals and deleted rows are empty the next time
            ' FnAssignToDataset reads them.
            GRDDetails.ClearGrid()

            HDNPk_Id.Value = ""
            TXTOprtnId.Text = ""
            TXTOprtnName.Text = ""
            TXTOptnID.Text = ""
            TXTGLHeadName.Text = ""
            TXTSetlmntId.Text = ""
            TXTSetlmntGlHeadName.Text = ""

            FnSetBlnValue(CHKChlnPrnt, "False")
            FnSetBlnValue(CHKAutoCr, "False")
            HDNOpBrId.Value = ""
            HDN_HDU_PK_ID.Value = ""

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
    ''' Clears only the two screen-id key fields, so the other values on the form survive a key
    ''' change.
    ''' </summary>
    Function FnClearKeyCtls() As Object
        Try
            DTXTScrId.Text = ""
            TXTScrId.Text = ""
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Sends focus to TXTOprtnId whether or not the page is a child page. Focus is set only when
    ''' that control is enabled.
    ''' </summary>
    Function FnFocusToFirstCtl() As Object
        Try
            If IsChildPage Then
                If TXTOprtnId.Enabled = True Then
                    SetFocus("TXTOprtnId")
                End If
            Else
                If TXTOprtnId.Enabled = True Then
                    SetFocus("TXTOprtnId")
                End If
            End If

        Catch
            Throw
        End Try
    End Function

End Class
End Namespace
