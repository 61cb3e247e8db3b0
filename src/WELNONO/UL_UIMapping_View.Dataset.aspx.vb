' Moves the page's form data between its controls and an in-memory DataSet, and sends that DataSet
' to the server for save, fetch and delete round trips. FnInitDataset builds seven single-row
' tables. FnAssignToDataset copies the controls into row 0 of each table, and FnRetriveFromDs
' copies row 0 back into the controls, so the two must map the same columns to the same controls.
' Each round-trip method refreshes the DataSet, stamps evDateTime, serialises ColnEntVar and
' dsFlds to XML, hands it to objOMan, passes the reply to FuncGetXMLString, and returns the first
' reply element. dsFlds must be built by FnInitDataset before any other method here, because they
' all index its tables by name.
Imports System.Xml
Imports System.Data
Imports System.Data.SqlClient
Namespace WELNONO
#Region " UI Main Class - UL_UIMapping_View "
Partial Public Class UL_UIMapping_View
    Inherits System.Web.UI.Page

#Region "Session Functions"
    '------------------------------------------------------------------------------
    ' Procedure Name: FnAsgnSessionVar
    ' Procedure Parameters: 
    ' Procedure Returns: 
    ' Procedure Purpose : Assigns and returns value to session variable 
    '                     from the column passed to the function 
    '------------------------------------------------------------------------------
    Function FnAsgnSessionVar()
        ' No return type is declared, so this Function returns Object, and since it never assigns
        ' its own name the caller always receives Nothing; its effect is only the Session write.
        Try

            ' A tag held in ViewState takes priority over the evOprtnTag column, so the column is
            ' only consulted when the ViewState entry is empty.
            If ViewState("OprtnTagTemp") <> Nothing Then

                'Parent Page Action
                If Left(ViewState("OprtnTagTemp"), 1) = "G" Then
                    ' Only the first character of the tag is kept; a leading "G" is stored as "N",
                    ' and any other letter is stored as is, e.g. a tag starting with "V" stores
                    ' "V".
                    Session("ParentPgAction") = "N"
                Else
                    Session("ParentPgAction") = Left(ViewState("OprtnTagTemp"), 1)
                End If
            Else

                'Parent Page Action
                If Left(FnRtnColValue("evOprtnTag"), 1) = "G" Then
                    ' Same mapping as the ViewState branch, applied to the evOprtnTag column value
                    ' instead; FnRtnColValue is called a second time in the Else branch rather
                    ' than reusing the first result.
                    Session("ParentPgAction") = "N"
                Else
                    Session("ParentPgAction") = Left(FnRtnColValue("evOprtnTag"), 1)
                End If
            End If
        Catch
            ' The bare Throw rethrows with the original stack trace, so the Try/Catch adds nothing
            ' and every failure reaches the caller unchanged; the same pattern is used throughout
            ' this class.
            Throw
        End Try
    End Function
    '------------------------------------------------------------------------------
    ' Procedure Name: FnRetSessionVar 
    ' Procedure Parameters: 
    ' Procedure Returns: 
    ' Procedure Purpose : Return to the other form by setting the appropriate value to 
    '                     the specified xml column 
    '------------------------------------------------------------------------------
    Function FnRetSessionVar()

        Try
            ' Reverses FnAsgnSessionVar: the one-letter action saved in Session("ParentPgAction")
            ' is placed in ToolTxt and then written into the evOprtnTag column, with False as the
            ' third argument.
            ToolTxt.Value = Session("ParentPgAction")
            FnChangeColValues("evOprtnTag", ToolTxt.Value, False)
            ' Refreshes every table from the current controls after the tag change, so the DataSet
            ' reflects the form when control returns to the caller.
            FnAssignToDataset()
        Catch
            Throw
        End Try
    End Function

    '------------------------------------------------------------------------------
    ' Procedure Name: FnSaveValues
    ' Procedure Parameters: 
    ' Procedure Returns: String
    ' Procedure Purpose : Sets the XML string
    '                     calls database update
    '                     gets message back in xml string
    '                     shows message
    '                     returns the function result
    '------------------------------------------------------------------------------
    Function FnSaveValues()

        Try
            ' Controls are copied into dsFlds first; skipping this would send the values left from
            ' the previous round trip instead of what the user entered.
            FnAssignToDataset()
            ' The timestamp is the date formatted with Global_asax.DateFormat, two spaces, then
            ' the TimeSpan text of the time of day; at 14:05:09.1234567 the second part is
            ' "14:05:09.1234567", fractional seconds included.
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) + "  " + Now.TimeOfDay.ToString, False)
            ' The two-element declaration is replaced by the array returned from objOMan on the
            ' next line; only indexes 0 and 1 are read from it.
            Dim strArr(1) As String
            ' The request XML is built from ColnEntVar, dsFlds and strErrMsg; only this save path
            ' passes blnAllowOverride, and the fetch and delete paths below do not.
            strArr = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, strErrMsg), blnAllowOverride)
            ' Element 1 of the reply is handed to FuncGetXMLString together with the same
            ' ColnEntVar and dsFlds, strRtnErrMsg and strDetXmlSchema, so any reply processing
            ' happens before FnExecuteTask runs.
            objXmlMsg.FuncGetXMLString(strArr(1), ColnEntVar, dsFlds, strRtnErrMsg, strDetXmlSchema)
            ' Element 0 of the reply becomes the return value; since the Function has no declared
            ' type it is returned as Object.
            FnSaveValues = strArr(0)

            ' Runs after the reply is processed, so whatever FnExecuteTask reads sees the
            ' post-save state.
            FnExecuteTask(False)

        Catch
            Throw
        End Try

    End Function

    '------------------------------------------------------------------------------
    ' Procedure Name: FnRetValues
    ' Procedure Parameters: 
    ' Procedure Returns: String
    ' Procedure Purpose : Sets the XML string
    '                     gets message back in xml string
    '                     returns the xml message
    '------------------------------------------------------------------------------
    Function FnRetValues() As String
        Try
            ' Same sequence as FnSaveValues but through FnFetchFrmDB and without the override
            ' flag: refresh dsFlds, stamp evDateTime, send, process element 1, return element 0,
            ' run FnExecuteTask(False).
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) + "  " + Now.TimeOfDay.ToString, False)
            Dim strArr(1) As String
            ' The request carries whatever ColnEntVar and dsFlds hold at this moment, so key
            ' values such as ScrId and Pk_Id must be in the controls before the call.
            strArr = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, strErrMsg))
            objXmlMsg.FuncGetXMLString(strArr(1), ColnEntVar, dsFlds, strRtnErrMsg, strDetXmlSchema)
            FnRetValues = strArr(0)

            FnExecuteTask(False)

        Catch
            Throw
        End Try
    End Function

    '------------------------------------------------------------------------------
    ' Procedure Name: FnGetUnauthorised
    ' Procedure Parameters: 
    ' Procedure Returns: String
    ' Procedure Purpose : Sets the XML string
    '                     gets message back in xml string
    '                     returns the xml message 
    '------------------------------------------------------------------------------
    Function FnGetUnauthorised() As String
        ' The body is identical to FnRetValues, FnGetHistoryValues and FnGetDraftValues, so any
        ' difference between their results comes only from the state of ColnEntVar, dsFlds and the
        ' controls when each is called.
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) + "  " + Now.TimeOfDay.ToString, False)
            Dim strArr(1) As String
            ' Uses FnFetchFrmDB like the other read paths; the error text from building the
            ' request goes to strErrMsg and that from reading the reply goes to strRtnErrMsg.
            strArr = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, strErrMsg))
            objXmlMsg.FuncGetXMLString(strArr(1), ColnEntVar, dsFlds, strRtnErrMsg, strDetXmlSchema)
            FnGetUnauthorised = strArr(0)

            FnExecuteTask(False)

        Catch
            Throw
        End Try
    End Function

    '------------------------------------------------------------------------------
    ' Procedure Name: FnGetHistoryValues
    ' Procedure Parameters: 
    ' Procedure Returns: String
    ' Procedure Purpose : Sets the XML string
    '                     gets message back in xml string
    '                     returns the xml message
    '------------------------------------------------------------------------------
    Function FnGetHistoryValues() As String
        ' Same fetch sequence as FnRetValues; the evDateTime stamp is refreshed on each call, so
        ' the request always carries the current time.
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) + "  " + Now.TimeOfDay.ToString, False)
            Dim strArr(1) As String
            ' Reply element 1 is passed on with strDetXmlSchema and element 0 is returned, in the
            ' same order as the other fetch paths.
            strArr = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, strErrMsg))
            objXmlMsg.FuncGetXMLString(strArr(1), ColnEntVar, dsFlds, strRtnErrMsg, strDetXmlSchema)
            FnGetHistoryValues = strArr(0)

            FnExecuteTask(False)

        Catch
            Throw
        End Try
    End Function

    '------------------------------------------------------------------------------
    ' Procedure Name: FnGetDraftValues
    ' Procedure Parameters: 
    ' Procedure Returns: String
    ' Procedure Purpose : Sets the XML string
    '                     gets message back in xml string
    '                     returns the xml message
    '------------------------------------------------------------------------------
    Function FnGetDraftValues() As String
        ' Same fetch sequence as FnRetValues, with dsFlds refreshed from the controls before the
        ' request is built.
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) + "  " + Now.TimeOfDay.ToString, False)
            Dim strArr(1) As String
            strArr = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, strErrMsg))
            objXmlMsg.FuncGetXMLString(strArr(1), ColnEntVar, dsFlds, strRtnErrMsg, strDetXmlSchema)
            FnGetDraftValues = strArr(0)

            FnExecuteTask(False)

        Catch
            Throw
        End Try
    End Function
    '------------------------------------------------------------------------------
    ' Procedure Name: FnDeleteValues
    ' Procedure Parameters: 
    ' Procedure Returns: String
    ' Procedure Purpose : Sets the XML string
    '                     calls database delete
    '                     returns the xml message
    '------------------------------------------------------------------------------
    Function FnDeleteValues() As String
        ' Delete follows the same refresh, stamp, send and process order, so the keys sent are the
        ' ones currently on the form, not those from the last fetch.
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) + "  " + Now.TimeOfDay.ToString, False)
            Dim strArr(1) As String
            ' FnDeleteFrmDB gets only the request XML; unlike the save path, no override flag is
            ' passed.
            strArr = objOMan.FnDeleteFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, strErrMsg))
            objXmlMsg.FuncGetXMLString(strArr(1), ColnEntVar, dsFlds, strRtnErrMsg, strDetXmlSchema)
            FnDeleteValues = strArr(0)

            ' FnExecuteTask(False) runs after a delete just as after a save or fetch.
            FnExecuteTask(False)

        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Dataset Functions"

    ''' <summary>
    ''' Replaces dsFlds with a new, empty DataSet, discarding any earlier tables and rows, then adds
    ''' seven tables with one row each.
    ''' </summary>
    Function FnInitDataset()
        Try
            dsFlds = New DataSet
            ' DataSetName is the root element name the DataSet uses when it is written as XML.
            dsFlds.DataSetName = "DETAIL"

            '----------------------------------------
            'Adding tables to the dataset
            '----------------------------------------           

            '--------------------------
            'Add Table SAM_tBusnsOprtnUIMapng
            '--------------------------

            dsFlds.Tables.Add("SAM_tBusnsOprtnUIMapng")
            ' The row is added before the columns, so when each column is added the existing row
            ' gets DBNull in it; this is why FnRetriveFromDs reads every field through
            ' FnChkDBNull.
            Dim newRowSAM_tBusnsOprtnUIMapng As DataRow = dsFlds.Tables("SAM_tBusnsOprtnUIMapng").NewRow
            dsFlds.Tables("SAM_tBusnsOprtnUIMapng").Rows.Add(newRowSAM_tBusnsOprtnUIMapng)
            ' newCol is a live reference to the table's column collection, so the Adds below
            ' change the table itself.
            Dim newCol As DataColumnCollection = dsFlds.Tables("SAM_tBusnsOprtnUIMapng").Columns

            With newCol
                .Add("DScrId", System.Type.GetType("System.String"))
                .Add("ScrId", System.Type.GetType("System.String"))
                .Add("ShowApprop", System.Type.GetType("System.String"))
                .Add("WOAcct", System.Type.GetType("System.String"))
                .Add("ChlnPrnt", System.Type.GetType("System.String"))
                .Add("AutoCr", System.Type.GetType("System.String"))
            End With
            ' Clearing the local variable only drops the reference; the columns remain on the
            ' table.
            newCol = Nothing

            '--------------------------
            'Add Table TBLCONTROL
            '--------------------------

            dsFlds.Tables.Add("TBLCONTROL")
            Dim newRowTBLCONTROL As DataRow = dsFlds.Tables("TBLCONTROL").NewRow
            dsFlds.Tables("TBLCONTROL").Rows.Add(newRowTBLCONTROL)
            Dim newCol4 As DataColumnCollection = dsFlds.Tables("TBLCONTROL").Columns

            With newCol4
                .Add("Details_GrdXml", System.Type.GetType("System.String"))
                .Add("Details_TotXml", System.Type.GetType("System.String"))
                .Add("Details_DelRows", System.Type.GetType("System.String"))
                ' The only non-string column in the DataSet; FnRetriveFromDs reads it with the
                ' "Int32" type name, and both places must change together.
                .Add("Details_GridRecCnt", System.Type.GetType("System.Int32"))
            End With
            newCol4 = Nothing

            '--------------------------
            'Add Table SAM_tUIMapping
            '--------------------------

            dsFlds.Tables.Add("SAM_tUIMapping")
            Dim newRowSAM_tUIMapping As DataRow = dsFlds.Tables("SAM_tUIMapping").NewRow
            dsFlds.Tables("SAM_tUIMapping").Rows.Add(newRowSAM_tUIMapping)
            Dim newCol5 As DataColumnCollection = dsFlds.Tables("SAM_tUIMapping").Columns

            With newCol5
                ' Pk_Id is filled from the hidden field HDNPk_Id and is cleared by FnClearCtls,
                ' not by FnClearKeyCtls.
                .Add("Pk_Id", System.Type.GetType("System.String"))
            End With
            newCol5 = Nothing

            '--------------------------
            'Add Table SAM_tBusnsOprtnMst
            '--------------------------

            dsFlds.Tables.Add("SAM_tBusnsOprtnMst")
            Dim newRowSAM_tBusnsOprtnMst As DataRow = dsFlds.Tables("SAM_tBusnsOprtnMst").NewRow
            dsFlds.Tables("SAM_tBusnsOprtnMst").Rows.Add(newRowSAM_tBusnsOprtnMst)
            Dim newCol6 As DataColumnCollection = dsFlds.Tables("SAM_tBusnsOprtnMst").Columns

            With newCol6
                .Add("OprtnId", System.Type.GetType("System.String"))
                .Add("OprtnName", System.Type.GetType("System.String"))
            End With
            newCol6 = Nothing

            '--------------------------
            'Add Table SAM_tBusnsOprtnDetls
            '--------------------------

            dsFlds.Tables.Add("SAM_tBusnsOprtnDetls")
            Dim newRowSAM_tBusnsOprtnDetls As DataRow = dsFlds.Tables("SAM_tBusnsOprtnDetls").NewRow
            dsFlds.Tables("SAM_tBusnsOprtnDetls").Rows.Add(newRowSAM_tBusnsOprtnDetls)
            Dim newCol7 As DataColumnCollection = dsFlds.Tables("SAM_tBusnsOprtnDetls").Columns

            With newCol7
                .Add("OptnID", System.Type.GetType("System.String"))
                .Add("GLHeadName", System.Type.GetType("System.String"))
            End With
            newCol7 = Nothing

            '--------------------------
            'Add Table SAM_tBusnsSetlmntOptns
            '--------------------------

            dsFlds.Tables.Add("SAM_tBusnsSetlmntOptns")
            Dim newRowSAM_tBusnsSetlmntOptns As DataRow = dsFlds.Tables("SAM_tBusnsSetlmntOptns").NewRow
            dsFlds.Tables("SAM_tBusnsSetlmntOptns").Rows.Add(newRowSAM_tBusnsSetlmntOptns)
            Dim newCol8 As DataColumnCollection = dsFlds.Tables("SAM_tBusnsSetlmntOptns").Columns

            With newCol8
                .Add("SetlmntId", System.Type.GetType("System.String"))
                .Add("SetlmntGlHeadName", System.Type.GetType("System.String"))
            End With
            newCol8 = Nothing

            '--------------------------
            'Add Table TBLCONTROLDEF
            '--------------------------

            dsFlds.Tables.Add("TBLCONTROLDEF")
            ' TBLCONTROLDEF holds one column, written from and read back into HDN_HDU_PK_ID.
            Dim newRowtblDEFControl As DataRow = dsFlds.Tables("TBLCONTROLDEF").NewRow
            dsFlds.Tables("TBLCONTROLDEF").Rows.Add(newRowtblDEFControl)
            Dim newCol9 As DataColumnCollection = dsFlds.Tables("TBLCONTROLDEF").Columns

            With newCol9
                .Add("HDU_PK_ID", System.Type.GetType("System.String"))
            End With
            newCol9 = Nothing

            '--------------------------
            'Add Table TBLOMTASK
            '--------------------------

            dsFlds.Tables.Add("TBLOMTASK")
            ' TBLOMTASK gets seven columns, but neither FnAssignToDataset nor FnRetriveFromDs
            ' copies any control into or out of them; the whole DataSet is passed to
            ' ProcClearOMTaskDS and FnGetOMTaskGroup.
            Dim newRowOMTASK As DataRow = dsFlds.Tables("TBLOMTASK").NewRow
            dsFlds.Tables("TBLOMTASK").Rows.Add(newRowOMTASK)
            Dim newCol3 As DataColumnCollection = dsFlds.Tables("TBLOMTASK").Columns

            With newCol3
                .Add("CTLID", System.Type.GetType("System.String"))
                .Add("ENABLE", System.Type.GetType("System.String"))
                .Add("VISIBLE", System.Type.GetType("System.String"))
                .Add("READONLY", System.Type.GetType("System.String"))
                .Add("ROWHIDE", System.Type.GetType("System.String"))
                .Add("CLEARCTL", System.Type.GetType("System.String"))
                .Add("FOCUSTOCTRL", System.Type.GetType("System.String"))
            End With
            newCol3 = Nothing
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Each table section first guarantees a row, since Rows(0) would throw on an empty table, then
    ''' overwrites row 0 from the controls; rows beyond the first are never written.
    ''' </summary>
    Function FnAssignToDataset()
        Try
            '---Table parameters for table :SAM_tBusnsOprtnUIMapng---
            If dsFlds.Tables("SAM_tBusnsOprtnUIMapng").Rows.Count <= 0 Then
                Dim newRowSAM_tBusnsOprtnUIMapng As DataRow = dsFlds.Tables("SAM_tBusnsOprtnUIMapng").NewRow
                dsFlds.Tables("SAM_tBusnsOprtnUIMapng").Rows.Add(newRowSAM_tBusnsOprtnUIMapng)
            End If
            With dsFlds.Tables("SAM_tBusnsOprtnUIMapng").Rows(0)
                .Item("DScrId") = DTXTScrId.Text.ToString
                .Item("ScrId") = TXTScrId.Text.ToString
                ' The four checkbox columns are strings, so each checkbox state goes through
                ' FnRtnBlnValue, and FnRetriveFromDs reverses it with FnSetBlnValue.
                .Item("ShowApprop") = FnRtnBlnValue(CHKShowApprop)
                .Item("WOAcct") = FnRtnBlnValue(CHKWOAcct)
                .Item("ChlnPrnt") = FnRtnBlnValue(CHKChlnPrnt)
                .Item("AutoCr") = FnRtnBlnValue(CHKAutoCr)
            End With

            '---Table parameters for table :TBLCONTROL---
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                Dim newRowTBLCONTROL As DataRow = dsFlds.Tables("TBLCONTROL").NewRow
                dsFlds.Tables("TBLCONTROL").Rows.Add(newRowTBLCONTROL)
            End If
            With dsFlds.Tables("TBLCONTROL").Rows(0)
                ' The grid's state is stored as four values: its XML, the totals XML, the deleted
                ' rows, and the record count that goes into the Int32 column.
                .Item("Details_GrdXml") = GRDDetails.GetGridXml
                .Item("Details_TotXml") = GRDDetails.GetTotXml
                .Item("Details_DelRows") = GRDDetails.GetDelRows
                .Item("Details_GridRecCnt") = GRDDetails.GetRecCnt
            End With

            '---Table parameters for table :SAM_tUIMapping---
            If dsFlds.Tables("SAM_tUIMapping").Rows.Count <= 0 Then
                Dim newRowSAM_tUIMapping As DataRow = dsFlds.Tables("SAM_tUIMapping").NewRow
                dsFlds.Tables("SAM_tUIMapping").Rows.Add(newRowSAM_tUIMapping)
            End If
            With dsFlds.Tables("SAM_tUIMapping").Rows(0)
                ' The hidden field's value is copied with ToString, so the column receives a
                ' string.
                .Item("Pk_Id") = HDNPk_Id.Value.ToString
            End With

            '---Table parameters for table :SAM_tBusnsOprtnMst---
            If dsFlds.Tables("SAM_tBusnsOprtnMst").Rows.Count <= 0 Then
                Dim newRowSAM_tBusnsOprtnMst As DataRow = dsFlds.Tables("SAM_tBusnsOprtnMst").NewRow
                dsFlds.Tables("SAM_tBusnsOprtnMst").Rows.Add(newRowSAM_tBusnsOprtnMst)
            End If
            With dsFlds.Tables("SAM_tBusnsOprtnMst").Rows(0)
                .Item("OprtnId") = VLBOprtnId.Text.ToString
                .Item("OprtnName") = VLBOprtnName.Text.ToString
            End With

            '---Table parameters for table :SAM_tBusnsOprtnDetls---
            If dsFlds.Tables("SAM_tBusnsOprtnDetls").Rows.Count <= 0 Then
                Dim newRowSAM_tBusnsOprtnDetls As DataRow = dsFlds.Tables("SAM_tBusnsOprtnDetls").NewRow
                dsFlds.Tables("SAM_tBusnsOprtnDetls").Rows.Add(newRowSAM_tBusnsOprtnDetls)
            End If
            With dsFlds.Tables("SAM_tBusnsOprtnDetls").Rows(0)
                .Item("OptnID") = VLBOptnID.Text.ToString
                .Item("GLHeadName") = VLBGLHeadName.Text.ToString
            End With

            '---Table parameters for table :SAM_tBusnsSetlmntOptns---
            If dsFlds.Tables("SAM_tBusnsSetlmntOptns").Rows.Count <= 0 Then
                Dim newRowSAM_tBusnsSetlmntOptns As DataRow = dsFlds.Tables("SAM_tBusnsSetlmntOptns").NewRow
                dsFlds.Tables("SAM_tBusnsSetlmntOptns").Rows.Add(newRowSAM_tBusnsSetlmntOptns)
            End If
            With dsFlds.Tables("SAM_tBusnsSetlmntOptns").Rows(0)
                .Item("SetlmntId") = VLBSetlmntId.Text.ToString
                .Item("SetlmntGlHeadName") = VLBSetlmntGlHeadName.Text.ToString
            End With

            '---Table parameters for table :TBLCONTROLDEF---
            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                Dim newRowtblDEFControl As DataRow = dsFlds.Tables("TBLCONTROLDEF").NewRow
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(newRowtblDEFControl)
            End If
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                ' HDN_HDU_PK_ID is the last control copied; any new field must also be added to
                ' FnInitDataset, FnRetriveFromDs, FnClearCtls and FnEnableCtls so the mappings
                ' stay matched.
                .Item("HDU_PK_ID") = HDN_HDU_PK_ID.Value.ToString
            End With
            ' TBLOMTASK only has its row ensured here; no control values are written to it.
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                Dim newRowOMTASK As DataRow = dsFlds.Tables("TBLOMTASK").NewRow
                dsFlds.Tables("TBLOMTASK").Rows.Add(newRowOMTASK)
            End If
            ' Runs last, after every table has at least one row.
            ProcClearOMTaskDS(dsFlds)

        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Mirror of FnAssignToDataset: row 0 of each table is pushed into its control, with each value
    ''' passed through FnChkDBNull so the DBNull fields left by FnInitDataset can be assigned.
    ''' </summary>
    Function FnRetriveFromDs()
        Try
            ' The four status spans come from ColnEntVar columns rather than from dsFlds, so they
            ' update even though no table holds them.
            sbRecStatus.InnerText = FnRtnColValue("evRecStatus")
            sbRecModifiedStatus.InnerText = FnRtnColValue("evRecModifiedStatus")
            sbModifiedBy.InnerText = FnRtnColValue("evModifiedBy")
            sbModifiedDate.InnerText = FnRtnColValue("evModifiedDate")

            '---Table parameters for table : SAM_tBusnsOprtnUIMapng---
            If dsFlds.Tables("SAM_tBusnsOprtnUIMapng").Rows.Count <= 0 Then
                ' An empty table gets a blank row, so the controls below are set from DBNull
                ' values rather than the read failing.
                Dim newRowSAM_tBusnsOprtnUIMapng As DataRow = dsFlds.Tables("SAM_tBusnsOprtnUIMapng").NewRow
                dsFlds.Tables("SAM_tBusnsOprtnUIMapng").Rows.Add(newRowSAM_tBusnsOprtnUIMapng)
            End If
            With dsFlds.Tables("SAM_tBusnsOprtnUIMapng").Rows(0)
                ' Reads the same columns FnAssignToDataset writes, in the same order, so a value
                ' written and read back returns to the control it came from.
                DTXTScrId.Text = FnChkDBNull(.Item("DScrId"), "String")
                TXTScrId.Text = FnChkDBNull(.Item("ScrId"), "String")
                ' The stored string is passed to FnSetBlnValue, the counterpart of the
                ' FnRtnBlnValue call used when saving.
                FnSetBlnValue(CHKShowApprop, FnChkDBNull(.Item("ShowApprop"), "String"))
                FnSetBlnValue(CHKWOAcct, FnChkDBNull(.Item("WOAcct"), "String"))
                FnSetBlnValue(CHKChlnPrnt, FnChkDBNull(.Item("ChlnPrnt"), "String"))
                FnSetBlnValue(CHKAutoCr, FnChkDBNull(.Item("AutoCr"), "String"))
            End With

            '---Table parameters for table :TBLCONTROL---
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                Dim newRowTBLCONTROL As DataRow = dsFlds.Tables("TBLCONTROL").NewRow
                dsFlds.Tables("TBLCONTROL").Rows.Add(newRowTBLCONTROL)
            End If
            With dsFlds.Tables("TBLCONTROL").Rows(0)
                ' Assigning the four grid properties gives the grid back the state captured by
                ' FnAssignToDataset.
                GRDDetails.GetGridXml = FnChkDBNull(.Item("Details_GrdXml"), "String")
                GRDDetails.GetTotXml = FnChkDBNull(.Item("Details_TotXml"), "String")
                GRDDetails.GetDelRows = FnChkDBNull(.Item("Details_DelRows"), "String")
                ' "Int32" matches the column type set in FnInitDataset; the other grid values use
                ' "String".
                GRDDetails.GetRecCnt = FnChkDBNull(.Item("Details_GridRecCnt"), "Int32")
            End With

            '---Table parameters for table :SAM_tUIMapping---
            If dsFlds.Tables("SAM_tUIMapping").Rows.Count <= 0 Then
                Dim newRowSAM_tUIMapping As DataRow = dsFlds.Tables("SAM_tUIMapping").NewRow
                dsFlds.Tables("SAM_tUIMapping").Rows.Add(newRowSAM_tUIMapping)
            End If
            With dsFlds.Tables("SAM_tUIMapping").Rows(0)
                ' Restores the hidden key, so a later save or delete sends the Pk_Id that came
                ' back in the DataSet.
                HDNPk_Id.Value = FnChkDBNull(.Item("Pk_Id"), "String")
            End With

            '---Table parameters for table :SAM_tBusnsOprtnMst---
            If dsFlds.Tables("SAM_tBusnsOprtnMst").Rows.Count <= 0 Then
                Dim newRowSAM_tBusnsOprtnMst As DataRow = dsFlds.Tables("SAM_tBusnsOprtnMst").NewRow
                dsFlds.Tables("SAM_tBusnsOprtnMst").Rows.Add(newRowSAM_tBusnsOprtnMst)
            End If
            With dsFlds.Tables("SAM_tBusnsOprtnMst").Rows(0)
                VLBOprtnId.Text = FnChkDBNull(.Item("OprtnId"), "String")
                VLBOprtnName.Text = FnChkDBNull(.Item("OprtnName"), "String")
            End With

            '---Table parameters for table :SAM_tBusnsOprtnDetls---
            If dsFlds.Tables("SAM_tBusnsOprtnDetls").Rows.Count <= 0 Then
                Dim newRowSAM_tBusnsOprtnDetls As DataRow = dsFlds.Tables("SAM_tBusnsOprtnDetls").NewRow
                dsFlds.Tables("SAM_tBusnsOprtnDetls").Rows.Add(newRowSAM_tBusnsOprtnDetls)
            End If
            With dsFlds.Tables("SAM_tBusnsOprtnDetls").Rows(0)
                VLBOptnID.Text = FnChkDBNull(.Item("OptnID"), "String")
                VLBGLHeadName.Text = FnChkDBNull(.Item("GLHeadName"), "String")
            End With

            '---Table parameters for table :SAM_tBusnsSetlmntOptns---
            If dsFlds.Tables("SAM_tBusnsSetlmntOptns").Rows.Count <= 0 Then
                Dim newRowSAM_tBusnsSetlmntOptns As DataRow = dsFlds.Tables("SAM_tBusnsSetlmntOptns").NewRow
                dsFlds.Tables("SAM_tBusnsSetlmntOptns").Rows.Add(newRowSAM_tBusnsSetlmntOptns)
            End If
            With dsFlds.Tables("SAM_tBusnsSetlmntOptns").Rows(0)
                VLBSetlmntId.Text = FnChkDBNull(.Item("SetlmntId"), "String")
                VLBSetlmntGlHeadName.Text = FnChkDBNull(.Item("SetlmntGlHeadName"), "String")
            End With

            '---Table parameters for table :TBLCONTROLDEF---
            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                Dim newRowtblDEFControl As DataRow = dsFlds.Tables("TBLCONTROLDEF").NewRow
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(newRowtblDEFControl)
            End If
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                ' The last table-to-control copy; the TBLOMTASK block below moves no values into
                ' controls.
                HDN_HDU_PK_ID.Value = FnChkDBNull(.Item("HDU_PK_ID"), "String")
            End With

            ' TBLOMTASK gets a row before FnGetOMTaskGroup receives the DataSet, matching the
            ' order used in FnAssignToDataset.
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                Dim newRowOMTASK As DataRow = dsFlds.Tables("TBLOMTASK").NewRow
                dsFlds.Tables("TBLOMTASK").Rows.Add(newRowOMTASK)
            End If

            ' Runs after every control has been filled from the DataSet.
            FnGetOMTaskGroup(dsFlds)
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Form Functions"
    '------------------------------------------------------------------------------
    ' Procedure Name: FnClearParentFrmCtls 
    ' Procedure Parameters: 
    ' Procedure Returns: 
    ' Procedure Purpose : Clears all the parent form controls
    '------------------------------------------------------------------------------
    Function FnClearParentFrmCtls()
        Try
        Catch
            Throw
        End Try
    End Function

    '------------------------------------------------------------------------------
    ' Procedure Name: FnClearCtls 
    ' Procedure Parameters: 
    ' Procedure Returns: 
    ' Procedure Purpose : Clears all the form controls
    '------------------------------------------------------------------------------
    Function FnClearCtls()
        ' Resets the data controls but leaves DTXTScrId and TXTScrId alone; those are cleared by
        ' FnClearKeyCtls, so a full reset needs both calls.
        Try
            'Procedure for clear the control values     
            FnSetBlnValue(CHKShowApprop, False)
            ' Checkboxes are cleared through FnSetBlnValue with False rather than by setting
            ' Checked directly.
            FnSetBlnValue(CHKWOAcct, False)
            ' Clearing the grid empties what GetGridXml, GetTotXml, GetDelRows and GetRecCnt will
            ' report at the next FnAssignToDataset.
            GRDDetails.ClearGrid()
            ' Emptying the hidden key means the next FnAssignToDataset writes an empty Pk_Id.
            HDNPk_Id.Value = ""
            VLBOprtnId.Text = ""
            VLBOprtnName.Text = ""
            VLBOptnID.Text = ""
            VLBGLHeadName.Text = ""
            VLBSetlmntId.Text = ""
            VLBSetlmntGlHeadName.Text = ""
            FnSetBlnValue(CHKChlnPrnt, False)
            FnSetBlnValue(CHKAutoCr, False)
            ' Empties the value behind the TBLCONTROLDEF column.
            HDN_HDU_PK_ID.Value = ""
        Catch
            Throw
        End Try
    End Function

    '------------------------------------------------------------------------------
    ' Procedure Name: FnClearParentFrmKeyCtls 
    ' Procedure Parameters: 
    ' Procedure Returns: 
    ' Procedure Purpose : Clears only parent form key controls
    '------------------------------------------------------------------------------
    Function FnClearParentFrmKeyCtls()
        Try
        Catch
            Throw
        End Try
    End Function

    '------------------------------------------------------------------------------
    ' Procedure Name: FnClearKeyCtls 
    ' Procedure Parameters: 
    ' Procedure Returns: 
    ' Procedure Purpose : Clears only key form controls
    '------------------------------------------------------------------------------
    Function FnClearKeyCtls()
        Try
            ' Only these two text boxes count as key controls here; they map to the DScrId and
            ' ScrId columns.
            DTXTScrId.Text = ""
            TXTScrId.Text = ""
        Catch
            Throw
        End Try
    End Function

    '------------------------------------------------------------------------------
    ' Procedure Name: FnFocusToFirstCtl 
    ' Procedure Parameters: 
    ' Procedure Returns: 
    ' Procedure Purpose : Focus to to first control
    '------------------------------------------------------------------------------
    Function FnFocusToFirstCtl()
        ' Focus goes to VLBOprtnId in both branches, and only while it is enabled, so after
        ' FnEnableCtls(False) no focus is set.
        Try
            If IsChildPage Then
                If VLBOprtnId.Enabled Then
                    SetFocus("VLBOprtnId")
                End If
            Else
                If VLBOprtnId.Enabled Then
                    SetFocus("VLBOprtnId")
                End If
            End If
        Catch
            Throw
        End Try
    End Function

    '------------------------------------------------------------------------------
    ' Procedure Name: FnEnableParentFrmCtls 
    ' Procedure Parameters: Enabled (boolean) - true, false
    ' Procedure Returns: 
    ' Procedure Purpose : Enables Parent form controls
    '------------------------------------------------------------------------------
    Function FnEnableParentFrmCtls(ByVal Enabled As Boolean)
        Try
        Catch
            Throw
        End Try
    End Function

    '------------------------------------------------------------------------------
    ' Procedure Name: FnEnableCtls 
    ' Procedure Parameters: Enabled (boolean) - true, false
    ' Procedure Returns: 
    ' Procedure Purpose : Enables form controls
    '------------------------------------------------------------------------------
    Function FnEnableCtls(ByVal Enabled As Boolean)
        ' Sets Enabled on every data control with the same flag; the key text boxes DTXTScrId and
        ' TXTScrId are not changed here.
        Try
            'Procedure for enable the controls
            CHKShowApprop.Enabled = Enabled
            CHKWOAcct.Enabled = Enabled
            ' Disabling GRDDetails also makes FnFocusToFirstCtl skip focus, since it checks
            ' VLBOprtnId, which this method disables in the same call.
            GRDDetails.Enabled = Enabled
            VLBOprtnId.Enabled = Enabled
            VLBOprtnName.Enabled = Enabled
            VLBOptnID.Enabled = Enabled
            VLBGLHeadName.Enabled = Enabled
            VLBSetlmntId.Enabled = Enabled
            VLBSetlmntGlHeadName.Enabled = Enabled
            CHKChlnPrnt.Enabled = Enabled
            CHKAutoCr.Enabled = Enabled
        Catch
            Throw
        End Try
    End Function

    '------------------------------------------------------------------------------
    ' Procedure Name: FnEnableParentFrmBtnCtls 
    ' Procedure Parameters: Enabled (boolean) - true, false
    ' Procedure Returns: 
    ' Procedure Purpose : Enables Parent form button controls
    '------------------------------------------------------------------------------
    Function FnEnableParentFrmBtnCtls(ByVal Enabled As Boolean)
        Try
        Catch
            Throw
        End Try
    End Function

    '------------------------------------------------------------------------------
    ' Procedure Name: FnEnableBtnCtls 
    ' Procedure Parameters: Enabled (boolean) - true, false
    ' Procedure Returns: 
    ' Procedure Purpose : Enables Form button controls
    '------------------------------------------------------------------------------
    Function FnEnableBtnCtls(ByVal Enabled As Boolean)
        Try
        Catch
            Throw
        End Try
    End Function

#End Region

End Class
#End Region
End Namespace
