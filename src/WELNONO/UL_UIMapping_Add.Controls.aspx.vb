' Manages the enabled state, cleared values and server round trips of the business-operation UI
' mapping page. The FnEnable methods switch the page between a key mode, where only the screen ID
' and its lookup can be used, and an entry mode for the remaining fields; FnShowNonKeyFlds drives
' them together and then moves focus. FnClearDataset resets the first row of each table in dsFlds,
' the dataset that every round trip serializes. FnExecuteValues, FnUIEventRtnFuncs and
' FnPageInitFuncs stamp evDateTime, send dsFlds as XML through objOMan, load the returned XML back
' into dsFlds, and then run FnExecuteTask. FnExecuteTask reads evTaskName from that reloaded data
' and emits a client script that calls FnExecuteTasks once for each pipe-separated task name.
Imports WELNONO.SAM.OM
Imports WELNONOFRW.FRW
Namespace WELNONO
Partial Public Class UL_UIMapping_Add
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

#End Region

#Region "Controls related code"

#Region "User defined Methods"

    Public Function FnEnableParentFrmCtls(ByVal Enabled As Boolean)
        Try

        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Turns the non-key entry fields on or off as a group: the two checkbox pairs, the details
    ''' grid, and the operation, option and settlement text boxes. FnShowNonKeyFlds passes the
    ''' opposite flag to FnEnableKeyCtls, so these fields and the screen ID field are never editable
    ''' at the same time.
    ''' </summary>
    Public Function FnEnableCtls(ByVal Enabled As Boolean)
        Try
            CHKShowApprop.Enabled = Enabled
            CHKWOAcct.Enabled = Enabled
            GRDDetails.Enabled = Enabled
            TXTOprtnId.Enabled = Enabled
            TXTOprtnName.Enabled = Enabled
            TXTOptnID.Enabled = Enabled
            TXTGLHeadName.Enabled = Enabled
            TXTSetlmntId.Enabled = Enabled
            TXTSetlmntGlHeadName.Enabled = Enabled
            CHKChlnPrnt.Enabled = Enabled
            CHKAutoCr.Enabled = Enabled
        Catch ex As Exception
            ' Throw with no argument rethrows the caught exception with its original stack trace,
            ' so each Try block here passes errors straight to the caller unchanged.
            Throw
        End Try
    End Function
    Public Function FnEnableParentFrmBtnCtls(ByVal Enabled As Boolean)
        Try

        Catch ex As Exception
            Throw
        End Try
    End Function
    Public Function FnEnableBtnCtls(ByVal Enabled As Boolean)
        Try

        Catch ex As Exception
            Throw
        End Try
    End Function

    Public Function FnEnableParentFrmKeyCtls(ByVal Enabled As Boolean)
        Try

        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' TXTScrId is the only key field. It is enabled when the non-key fields are disabled, and
    ''' FnFocusToFirstKCtl checks this state before setting focus.
    ''' </summary>
    Public Function FnEnableKeyCtls(ByVal Enabled As Boolean)
        Try
            TXTScrId.Enabled = Enabled
        Catch ex As Exception
            Throw
        End Try
    End Function

    Public Function FnEnableParentFrmSubKeyCtls(ByVal Enabled As Boolean)
        Try

        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Handles the lookup control beside the screen ID. It uses the HTML Disabled property, which
    ''' is the inverse of Enabled, and swaps the CSS class between "find" and "finddisabled" so the
    ''' control's look matches its state.
    ''' </summary>
    Public Function FnEnableSubKeyCtls(ByVal Enabled As Boolean)
        Try
            TTFTXTScrId.Disabled = Not (Enabled)
            TTFTXTScrId.Attributes.Remove("Class")
            If Enabled Then
                TTFTXTScrId.Attributes.Add("Class", "find")
            Else
                TTFTXTScrId.Attributes.Add("Class", "finddisabled")
            End If

        Catch ex As Exception
            Throw
        End Try
    End Function

    Public Function FnEnableParentFrmSubCtls(ByVal Enabled As Boolean)
        Try

        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Applies the same Disabled and CSS class switch to the three lookup controls of the entry
    ''' fields: operation, option and settlement. The three controls always end up in the same
    ''' state.
    ''' </summary>
    Public Function FnEnableSubCtls(ByVal Enabled As Boolean)
        Try
            TTFTXTOprtnId.Disabled = Not (Enabled)
            TTFTXTOptnID.Disabled = Not (Enabled)
            TTFTXTSetlmntId.Disabled = Not (Enabled)
            TTFTXTOprtnId.Attributes.Remove("Class")
            TTFTXTOptnID.Attributes.Remove("Class")
            TTFTXTSetlmntId.Attributes.Remove("Class")
            If Enabled Then
                TTFTXTOprtnId.Attributes.Add("Class", "find")
                TTFTXTOptnID.Attributes.Add("Class", "find")
                TTFTXTSetlmntId.Attributes.Add("Class", "find")
            Else
                TTFTXTOprtnId.Attributes.Add("Class", "finddisabled")
                TTFTXTOptnID.Attributes.Add("Class", "finddisabled")
                TTFTXTSetlmntId.Attributes.Add("Class", "finddisabled")
            End If

        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Copies the value of column CtlName in row 0 of table TableName into the hidden field Hdnxml.
    ''' When SetXml is False the method does nothing. Row 0 must exist, so FnClearDataset, which
    ''' guarantees a row, has to run before this method.
    ''' </summary>
    Public Function FnGetOrSetAddDet(ByVal CtlName As String, ByVal TableName As String, ByVal SetXml As Boolean)
        Try
            If SetXml Then
                Hdnxml.Value = dsFlds.Tables(TableName).Rows(0).Item(CtlName)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Returns every table the page binds to a one-row blank state. A row is added only when the
    ''' table is empty, and then only row 0 is reset. Any extra rows are left as they are, so code
    ''' that reads Rows(0) afterwards always finds a row.
    ''' </summary>
    Public Function FnClearDataset()

        Try
            Dim DrSAM_tBusnsOprtnUIMapng As DataRow
            Dim DrSAM_tUIMapping As DataRow
            Dim DrSAM_tBusnsOprtnMst As DataRow
            Dim DrSAM_tBusnsOprtnDetls As DataRow
            Dim DrSAM_tBusnsSetlmntOptns As DataRow
            Dim DrTBLCONTROL As DataRow
            Dim DrTBLCONTROLDEF As DataRow
            Dim DrTBLOMTASK As DataRow

            ' Rows.Count being 0 or less means the table is empty. The new row is added so that
            ' the With block below can address Rows(0) without an index error.
            If dsFlds.Tables("SAM_tBusnsOprtnUIMapng").Rows.Count <= 0 Then
                DrSAM_tBusnsOprtnUIMapng = dsFlds.Tables("SAM_tBusnsOprtnUIMapng").NewRow
                dsFlds.Tables("SAM_tBusnsOprtnUIMapng").Rows.Add(DrSAM_tBusnsOprtnUIMapng)
            End If
            With dsFlds.Tables("SAM_tBusnsOprtnUIMapng").Rows(0)
                .Item("DScrId") = ""
                .Item("ScrId") = ""
                .Item("ShowApprop") = ""
                .Item("WOAcct") = ""
                .Item("ChlnPrnt") = ""
                .Item("AutoCr") = ""
            End With

            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                DrTBLCONTROL = dsFlds.Tables("TBLCONTROL").NewRow
                dsFlds.Tables("TBLCONTROL").Rows.Add(DrTBLCONTROL)
            End If
            With dsFlds.Tables("TBLCONTROL").Rows(0)
                .Item("Details_GrdXml") = ""
                .Item("Details_TotXml") = ""
                .Item("Details_DelRows") = ""
                ' The grid record count is reset to the number 0, not an empty string, unlike the
                ' grid XML, totals and deleted-rows columns beside it.
                .Item("Details_GridRecCnt") = 0
                .Item("OpBrId") = ""
            End With

            If dsFlds.Tables("SAM_tUIMapping").Rows.Count <= 0 Then
                DrSAM_tUIMapping = dsFlds.Tables("SAM_tUIMapping").NewRow
                dsFlds.Tables("SAM_tUIMapping").Rows.Add(DrSAM_tUIMapping)
            End If
            With dsFlds.Tables("SAM_tUIMapping").Rows(0)
                .Item("Pk_Id") = ""
            End With

            If dsFlds.Tables("SAM_tBusnsOprtnMst").Rows.Count <= 0 Then
                DrSAM_tBusnsOprtnMst = dsFlds.Tables("SAM_tBusnsOprtnMst").NewRow
                dsFlds.Tables("SAM_tBusnsOprtnMst").Rows.Add(DrSAM_tBusnsOprtnMst)
            End If
            With dsFlds.Tables("SAM_tBusnsOprtnMst").Rows(0)
                .Item("OprtnId") = ""
                .Item("OprtnName") = ""
            End With

            If dsFlds.Tables("SAM_tBusnsOprtnDetls").Rows.Count <= 0 Then
                DrSAM_tBusnsOprtnDetls = dsFlds.Tables("SAM_tBusnsOprtnDetls").NewRow
                dsFlds.Tables("SAM_tBusnsOprtnDetls").Rows.Add(DrSAM_tBusnsOprtnDetls)
            End If
            With dsFlds.Tables("SAM_tBusnsOprtnDetls").Rows(0)
                .Item("OptnID") = ""
                .Item("GLHeadName") = ""
            End With

            If dsFlds.Tables("SAM_tBusnsSetlmntOptns").Rows.Count <= 0 Then
                DrSAM_tBusnsSetlmntOptns = dsFlds.Tables("SAM_tBusnsSetlmntOptns").NewRow
                dsFlds.Tables("SAM_tBusnsSetlmntOptns").Rows.Add(DrSAM_tBusnsSetlmntOptns)
            End If
            With dsFlds.Tables("SAM_tBusnsSetlmntOptns").Rows(0)
                .Item("SetlmntId") = ""
                .Item("SetlmntGlHeadName") = ""
            End With

            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                DrTBLCONTROLDEF = dsFlds.Tables("TBLCONTROLDEF").NewRow
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(DrTBLCONTROLDEF)
            End If
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                .Item("HDU_PK_ID") = ""
            End With

            ' TBLOMTASK only gets a row here and none of its columns are reset. The row exists
            ' before the dataset is handed to ProcClearOMTaskDS.
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                DrTBLOMTASK = dsFlds.Tables("TBLOMTASK").NewRow
                dsFlds.Tables("TBLOMTASK").Rows.Add(DrTBLOMTASK)
            End If

            ProcClearOMTaskDS(dsFlds)

        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Switches the page between modes. ShwNonKeyflds True enables the entry fields and their
    ''' lookups and disables the screen ID and its lookup; False does the reverse. IsSetFocus False
    ''' leaves focus where it was, for callers that only need the enable state to change.
    ''' </summary>
    Public Function FnShowNonKeyFlds(ByVal ShwNonKeyflds As Boolean, Optional ByVal IsSetFocus As Boolean = True) As Object
        Try
            ' On a child page the parent-frame controls are disabled in both modes. On a
            ' standalone page they follow the same split as this page's own controls.
            If IsChildPage Then
                FnEnableParentFrmCtls(False)
                FnEnableParentFrmSubCtls(False)
                FnEnableParentFrmKeyCtls(False)
                FnEnableParentFrmSubKeyCtls(False)
            Else
                FnEnableParentFrmCtls(ShwNonKeyflds)
                FnEnableParentFrmSubCtls(ShwNonKeyflds)
                FnEnableParentFrmKeyCtls(Not (ShwNonKeyflds))
                FnEnableParentFrmSubKeyCtls(Not (ShwNonKeyflds))
            End If
            FnEnableCtls(ShwNonKeyflds)
            FnEnableSubCtls(ShwNonKeyflds)
            FnEnableKeyCtls(Not (ShwNonKeyflds))
            FnEnableSubKeyCtls(Not (ShwNonKeyflds))
            ' Focus goes to the first entry control in entry mode, or to the screen ID in key
            ' mode.
            If IsSetFocus Then
                If ShwNonKeyflds Then
                    FnFocusToFirstCtl()
                Else
                    FnFocusToFirstKCtl()
                End If
            End If

        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Sets focus on TXTScrId only when it is enabled, that is, after FnShowNonKeyFlds(False). The
    ''' child-page and standalone branches do the same thing.
    ''' </summary>
    Public Function FnFocusToFirstKCtl()
        Try

            If IsChildPage Then
                If TXTScrId.Enabled Then
                    SetFocus("TXTScrId")
                End If
            Else
                If TXTScrId.Enabled Then
                    SetFocus("TXTScrId")
                End If
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function
#End Region

#Region "Process to call UI Event Functions"

    ''' <summary>
    ''' Saves the page. It returns the status text from element 0 of the FnSetToDB result and loads
    ''' the XML in element 1 back into dsFlds. blnAllowOverride is passed through to FnSetToDB
    ''' unchanged.
    ''' </summary>
    Public Function FnExecuteValues()
        Try
            Dim strResArr() As String

            ' The control values have to be copied into dsFlds before it is serialized; otherwise
            ' the server would receive the values from the previous round trip.
            FnAssignToDataset()
            ' The timestamp is the date in Global_asax.DateFormat, then two spaces, then the time
            ' of day as TimeSpan text, such as 14:05:09.1234567.
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            strResArr = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            ' This parses the server's reply back into dsFlds, so the dataset now holds values set
            ' by the server, including evTaskName.
            objXmlMsg.FuncGetXMLString(strResArr(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)

            FnExecuteValues = strResArr(0)
            ' FnExecuteTask runs only after the reply has been loaded, so it picks up the task
            ' names that this call returned.
            FnExecuteTask()
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Follows the same round trip as FnExecuteValues, but sends the control name and event name of
    ''' a UI event to FnCallFrmUIEvent instead of saving.
    ''' </summary>
    Public Function FnUIEventRtnFuncs(ByVal CtlName As String, ByVal EventName As String) As String
        Try
            Dim strResArr() As String


            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            strResArr = objOMan.FnCallFrmUIEvent(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), CtlName, EventName)
            objXmlMsg.FuncGetXMLString(strResArr(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnUIEventRtnFuncs = strResArr(0)
            FnExecuteTask()
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Runs the page-initialization round trip. Unlike the other two round trips, it does not call
    ''' FnAssignToDataset first, so dsFlds is sent with whatever values it already holds.
    ''' </summary>
    Public Function FnPageInitFuncs() As String
        Try
            Dim strResArr() As String

            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            strResArr = objOMan.FnInitPage(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg))
            objXmlMsg.FuncGetXMLString(strResArr(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnPageInitFuncs = strResArr(0)
            FnExecuteTask()
        Catch ex As Exception
            Throw
        End Try
    End Function

#End Region
    ''' <summary>
    ''' Splits Value on "|" and handles each piece in one of two ways. When FnName is given, it
    ''' builds a chain of script calls; for example, "A|B" with "FnExecuteTasks" gives
    ''' "FnExecuteTasks('A');FnExecuteTasks('B');". When FnName is empty, it passes each piece to
    ''' FnExeCuteServerTasks and returns Nothing.
    ''' </summary>
    Private Function FnSplitTaskGrp(ByVal Value As String, ByVal FnName As String) As String
        Try
            Dim strFnArray() As String
            Dim Cnt As Integer
            Dim intCnt As Integer
            Dim retval As String
            strFnArray = Split(Value, "|")
            intCnt = strFnArray.Length - 1
            For Cnt = 0 To intCnt
                ' Each task name is put between single quotes without escaping, so a name that
                ' contains a quote would change the generated script.
                If FnName <> "" Then
                    retval += FnName + "('" + strFnArray(Cnt) + "');"
                Else
                    FnExeCuteServerTasks(strFnArray(Cnt))
                End If
            Next
            Return retval
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Runs the tasks named in evTaskName on both the client and the server. IsFromPB only chooses
    ''' the startup-script key, so the "ExecuteTask" and "DefaultExecuteTask" registrations do not
    ''' replace each other within one request.
    ''' </summary>
    Public Function FnExecuteTask(Optional ByVal IsFromPB As Boolean = False) As String
        Try
            Dim strScript As String

            ' The task list is kept in ViewState under "ScrTaskName". When evTaskName is empty,
            ' nothing is registered and no storage step runs.
            ViewState("ScrTaskName") = FnRtnColValue("evTaskName")
            If Me.ViewState("ScrTaskName") <> "" Then
                ' This builds one script block, for example "<SCRIPT
                ' language='javascript'>FnExecuteTasks('A');</SCRIPT>" for the task list "A".
                strScript = "<SCRIPT language='javascript'>" + FnSplitTaskGrp(ViewState("ScrTaskName"), "FnExecuteTasks") + "</SCRIPT>"
                If Not IsFromPB Then
                    RegisterStartupScript("ExecuteTask", strScript)
                Else
                    RegisterStartupScript("DefaultExecuteTask", strScript)
                End If
                ' This is the second pass over the same list, with an empty function name, which
                ' sends each task name to FnExeCuteServerTasks on the server.
                FnSplitTaskGrp(ViewState("ScrTaskName"), "")
                ' This runs only when tasks were present, after both the client and server passes.
                AsgnEntColintoStorage()
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Returns a fixed XML list that pairs each page control name with its display caption in one
    ''' Table element per control. PGCaption holds the page title, and some controls, such as
    ''' AutoCr, use their own name as the caption.
    ''' </summary>
    Public Function FnXMLforCaption() As String
        Try
            FnXMLforCaption = "" & _
                "<DETAIL>" & _
                "  <Table>" & _
                "    <PageCtlName>AutoCr</PageCtlName>" & _
                "    <PageCtlCaption>AutoCr</PageCtlCaption>" & _
                "  </Table>" & _
                "  <Table>" & _
                "    <PageCtlName>ChlnPrnt</PageCtlName>" & _
                "    <PageCtlCaption>Challan Printing</PageCtlCaption>" & _
                "  </Table>" & _
                "  <Table>" & _
                "    <PageCtlName>Details</PageCtlName>" & _
                "    <PageCtlCaption>Details</PageCtlCaption>" & _
                "  </Table>" & _
                "  <Table>" & _
                "    <PageCtlName>GLHeadName</PageCtlName>" & _
                "    <PageCtlCaption>Option Name</PageCtlCaption>" & _
                "  </Table>" & _
                "  <Table>" & _
                "    <PageCtlName>OpBrId</PageCtlName>" & _
                "    <PageCtlCaption>OpBrId</PageCtlCaption>" & _
                "  </Table>" & _
                "  <Table>" & _
                "    <PageCtlName>OprtnId</PageCtlName>" & _
                "    <PageCtlCaption>Operation ID</PageCtlCaption>" & _
                "  </Table>" & _
                "  <Table>" & _
                "    <PageCtlName>OprtnName</PageCtlName>" & _
                "    <PageCtlCaption>Operation Name</PageCtlCaption>" & _
                "  </Table>" & _
                "  <Table>" & _
                "    <PageCtlName>OptnID</PageCtlName>" & _
                "    <PageCtlCaption>Option ID</PageCtlCaption>" & _
                "  </Table>" & _
                "  <Table>" & _
                "    <PageCtlName>PGCaption</PageCtlName>" & _
                "    <PageCtlCaption>Business Operations UI Mapping</PageCtlCaption>" & _
                "  </Table>" & _
                "  <Table>" & _
                "    <PageCtlName>Pk_Id</PageCtlName>" & _
                "    <PageCtlCaption>Pk_Id</PageCtlCaption>" & _
                "  </Table>" & _
                "  <Table>" & _
                "    <PageCtlName>ScrId</PageCtlName>" & _
                "    <PageCtlCaption>Screen ID</PageCtlCaption>" & _
                "  </Table>" & _
                "  <Table>" & _
                "    <PageCtlName>SetlmntGlHeadName</PageCtlName>" & _
                "    <PageCtlCaption>Settlement Name</PageCtlCaption>" & _
                "  </Table>" & _
                "  <Table>" & _
                "    <PageCtlName>SetlmntId</PageCtlName>" & _
                "    <PageCtlCaption>Settlement ID</PageCtlCaption>" & _
                "  </Table>" & _
                "  <Table>" & _
                "    <PageCtlName>ShowApprop</PageCtlName>" & _
                "    <PageCtlCaption>ShowApprop</PageCtlCaption>" & _
                "  </Table>" & _
                "  <Table>" & _
                "    <PageCtlName>WOAcct</PageCtlName>" & _
                "    <PageCtlCaption>Without Acct Id</PageCtlCaption>" & _
                "  </Table>" & _
                "</DETAIL>"

        Catch ex As Exception
            Throw
        End Try
    End Function
#End Region

#Region "UI Rules Related Code, Please do not modify this portion of the code."

    Private Function FnExeCuteServerTasks(ByVal TaskName As String)

    End Function
#End Region

End Class
End Namespace
