' Moves values between the page's text boxes, hidden fields and grid and row 0 of each of four
' tables in the shared dataset dsFlds, and drives round trips to objOMan. FnAssignToDataset copies
' controls into the rows, FnRetriveFromDs copies the rows back, and FnClearDataset blanks them.
' The enable, clear and focus helpers split controls into key controls (the purpose fields) and
' non-key controls, and FnShowNonKeyFlds switches the two groups opposite to each other.
' FnExecuteValues, FnPrintValues, FnUIEventRtnFuncs and FnPageInitFuncs each serialize dsFlds with
' objXmlMsg, send it to objOMan, pass the reply back through objXmlMsg.FuncGetXMLString together
' with dsFlds, and then run the task list named in evTaskName through FnExecuteTask.
Imports WELNONOFRW.FRW.TTXMLMessage
Imports WELNONO.SAM.OM
Imports System.Data

Namespace WELNONO
Partial Public Class UL_SAMSequenceCreator_View
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Copies the screen into row 0 of each table. Every table is first given a row if it is empty,
    ''' because reading Rows(0) on an empty DataTable throws. Only row 0 is ever read or written, so
    ''' each table holds one record for this page.
    ''' </summary>
    Public Function FnAssignToDataset()
        Try

            Dim tblNameRow As DataRow

            'Table:SAM_tSeqInitial
            If dsFlds.Tables("SAM_tSeqInitial").Rows.Count <= 0 Then
                ' NewRow only builds a detached row that matches the table's schema. Rows.Add
                ' attaches it so that Rows(0) exists for the With block below.
                tblNameRow = dsFlds.Tables("SAM_tSeqInitial").NewRow()
                dsFlds.Tables("SAM_tSeqInitial").Rows.Add(tblNameRow)
            End If
            With dsFlds.Tables("SAM_tSeqInitial").Rows(0)
                .Item("DPurpose") = DTXTPurpose.Text.ToString()
                .Item("Purpose") = TXTPurpose.Text.ToString()
                .Item("Location") = TXTLocation.Text.ToString()
                .Item("InitialVal") = TXTInitialVal.Text.ToString()
                .Item("CurrentVal") = TXTCurrentVal.Text.ToString()
                .Item("Prefix") = TXTPrefix.Text.ToString()
                .Item("Sufix") = TXTSufix.Text.ToString()
                .Item("IncBy") = TXTIncBy.Text.ToString()
                .Item("Maximum") = TXTMaximum.Text.ToString()
                .Item("PresentYear") = TXTPresentYear.Text.ToString()
                .Item("PresentMonth") = TXTPresentMonth.Text.ToString()
                .Item("FormatDigit") = TXTFormatDigit.Text.ToString()
            End With

            'Table:TBLCONTROL
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                tblNameRow = dsFlds.Tables("TBLCONTROL").NewRow()
                dsFlds.Tables("TBLCONTROL").Rows.Add(tblNameRow)
            End If
            With dsFlds.Tables("TBLCONTROL").Rows(0)
                .Item("OprBrID") = HDNOprBrID.Value.ToString()
                ' The grid's XML, totals XML, deleted rows and record count are kept as four
                ' columns, so FnRetriveFromDs can rebuild the grid through the matching setters.
                .Item("GRDItems_GrdXml") = GRDGRDItems.GetGridXml
                .Item("GRDItems_TotXml") = GRDGRDItems.GetTotXml
                .Item("GRDItems_DelRows") = GRDGRDItems.GetDelRows
                .Item("GRDItems_GridRecCnt") = GRDGRDItems.GetRecCnt
            End With

            'Table:TBLCONTROLDEF
            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                tblNameRow = dsFlds.Tables("TBLCONTROLDEF").NewRow()
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(tblNameRow)
            End If
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                .Item("HDU_PK_ID") = HDN_HDU_PK_ID.Value.ToString()
                .Item("URL") = HDN_URL.Value.ToString()
                .Item("DynTlBrChange") = HdnDynTlBrChange.Value.ToString()
                .Item("DisableAll") = HDNDisableAll.Value.ToString()
            End With

            'Table:TBLOMTASK
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                ' TBLOMTASK gets a row like the other tables, but it is not filled from controls.
                ' ProcClearOMTaskDS is handed the whole dataset instead.
                tblNameRow = dsFlds.Tables("TBLOMTASK").NewRow()
                dsFlds.Tables("TBLOMTASK").Rows.Add(tblNameRow)
            End If
            ProcClearOMTaskDS(dsFlds)

        Catch
            ' A bare Throw rethrows the original exception with its stack trace, so callers see
            ' the failure unchanged. Every method here wraps its body the same way.
            Throw
        End Try

    End Function
    ''' <summary>
    ''' The reverse of FnAssignToDataset. Status-bar texts come first from the entity values, then
    ''' row 0 of each table is pushed back into the controls. Empty tables get a blank row first, so
    ''' a fresh dataset loads as empty fields instead of throwing.
    ''' </summary>
    Public Function FnRetriveFromDs()
        Try

            Dim tblNameRow As DataRow

            sbRecStatus.InnerText = FnRtnColValue("evRecStatus")
            sbRecModifiedStatus.InnerText = FnRtnColValue("evRecModifiedStatus")
            sbModifiedBy.InnerText = FnRtnColValue("evModifiedBy")
            sbModifiedDate.InnerText = FnRtnColValue("evModifiedDate")


            'Table:SAM_tSeqInitial
            If dsFlds.Tables("SAM_tSeqInitial").Rows.Count <= 0 Then
                tblNameRow = dsFlds.Tables("SAM_tSeqInitial").NewRow()
                dsFlds.Tables("SAM_tSeqInitial").Rows.Add(tblNameRow)
            End If
            With dsFlds.Tables("SAM_tSeqInitial").Rows(0)
                ' Each column goes through FnChkDBNull with a type name before it reaches the
                ' control. Every text field is read as "String".
                DTXTPurpose.Text = FnChkDBNull(.Item("DPurpose"), "String")
                TXTPurpose.Text = FnChkDBNull(.Item("Purpose"), "String")
                TXTLocation.Text = FnChkDBNull(.Item("Location"), "String")
                TXTInitialVal.Text = FnChkDBNull(.Item("InitialVal"), "String")
                TXTCurrentVal.Text = FnChkDBNull(.Item("CurrentVal"), "String")
                TXTPrefix.Text = FnChkDBNull(.Item("Prefix"), "String")
                TXTSufix.Text = FnChkDBNull(.Item("Sufix"), "String")
                TXTIncBy.Text = FnChkDBNull(.Item("IncBy"), "String")
                TXTMaximum.Text = FnChkDBNull(.Item("Maximum"), "String")
                TXTPresentYear.Text = FnChkDBNull(.Item("PresentYear"), "String")
                TXTPresentMonth.Text = FnChkDBNull(.Item("PresentMonth"), "String")
                TXTFormatDigit.Text = FnChkDBNull(.Item("FormatDigit"), "String")
            End With

            'Table:TBLCONTROL
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                tblNameRow = dsFlds.Tables("TBLCONTROL").NewRow()
                dsFlds.Tables("TBLCONTROL").Rows.Add(tblNameRow)
            End If
            With dsFlds.Tables("TBLCONTROL").Rows(0)
                HDNOprBrID.Value = FnChkDBNull(.Item("OprBrID"), "String")
                GRDGRDItems.GetGridXml = FnChkDBNull(.Item("GRDItems_GrdXml"), "String")
                GRDGRDItems.GetTotXml = FnChkDBNull(.Item("GRDItems_TotXml"), "String")
                GRDGRDItems.GetDelRows = FnChkDBNull(.Item("GRDItems_DelRows"), "String")
                ' The record count is read as "Int32", which matches the 0 that FnClearDataset
                ' writes to this column.
                GRDGRDItems.GetRecCnt = FnChkDBNull(.Item("GRDItems_GridRecCnt"), "Int32")
            End With

            'Table:TBLCONTROLDEF
            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                tblNameRow = dsFlds.Tables("TBLCONTROLDEF").NewRow()
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(tblNameRow)
            End If
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                HDN_HDU_PK_ID.Value = FnChkDBNull(.Item("HDU_PK_ID"), "String")
                HDN_URL.Value = FnChkDBNull(.Item("URL"), "String")
                HdnDynTlBrChange.Value = FnChkDBNull(.Item("DynTlBrChange"), "String")
                HDNDisableAll.Value = FnChkDBNull(.Item("DisableAll"), "String")
            End With


            'Table:TBLOMTASK
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                tblNameRow = dsFlds.Tables("TBLOMTASK").NewRow()
                dsFlds.Tables("TBLOMTASK").Rows.Add(tblNameRow)
            End If
            ' Task rows are handed to FnGetOMTaskGroup rather than being copied into controls.
            FnGetOMTaskGroup(dsFlds)

        Catch
            Throw
        End Try

    End Function

    ''' <summary>
    ''' The parent-form hooks have empty bodies. FnShowNonKeyFlds still calls them, so on this page
    ''' they change nothing.
    ''' </summary>
    Public Function FnClearParentFrmCtls()
        Try
            ' TAble:SAM_tSeqInitial
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Clears the grid and the non-key fields. It leaves DTXTPurpose and TXTPurpose to
    ''' FnClearKeyCtls, and it does not touch HDNOprBrID.
    ''' </summary>
    Public Function FnClearCtls()
        Try

            ' TAble:SAM_tSeqInitial
            GRDGRDItems.ClearGrid()
            TXTLocation.Text = ""
            TXTInitialVal.Text = ""
            TXTCurrentVal.Text = ""
            TXTPrefix.Text = ""
            TXTSufix.Text = ""
            TXTIncBy.Text = ""
            TXTMaximum.Text = ""
            TXTPresentYear.Text = ""
            TXTPresentMonth.Text = ""
            TXTFormatDigit.Text = ""
            ' TAble:TBLCONTROLDEF
            HDN_HDU_PK_ID.Value = ""
            HDN_URL.Value = ""
            HdnDynTlBrChange.Value = ""
            HDNDisableAll.Value = ""
        Catch
            Throw
        End Try
    End Function
    Public Function FnClearParentFrmKeyCtls()
        Try

            ' TAble:SAM_tSeqInitial
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Clears only the two purpose fields, which make up the key group.
    ''' </summary>
    Public Function FnClearKeyCtls()
        Try

            ' TAble:SAM_tSeqInitial
            DTXTPurpose.Text = ""
            TXTPurpose.Text = ""
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Both branches do the same thing. Focus moves to TXTLocation only while it is enabled, so no
    ''' focus is set while the key group is active.
    ''' </summary>
    Public Function FnFocusToFirstCtl()
        Try

            If IsChildPage Then
                If TXTLocation.Enabled Then
                    SetFocus("TXTLocation")
                End If
            Else
                If TXTLocation.Enabled Then
                    SetFocus("TXTLocation")
                End If
            End If
        Catch
            Throw
        End Try
    End Function
    Public Function FnEnableParentFrmCtls(ByVal Enabled As Boolean)
        Try
            ' TAble:SAM_tSeqInitial
        Catch
            Throw
        End Try

    End Function
    ''' <summary>
    ''' Toggles the grid and every non-key text box together. btnAddToGRDGRDItems exposes Disabled
    ''' rather than Enabled, so it gets the inverted flag.
    ''' </summary>
    Public Function FnEnableCtls(ByVal Enabled As Boolean)
        Try

            ' TAble:SAM_tSeqInitial

            GRDGRDItems.Enabled = Enabled
            btnAddToGRDGRDItems.Disabled = Not Enabled
            TXTLocation.Enabled = Enabled
            TXTInitialVal.Enabled = Enabled
            TXTCurrentVal.Enabled = Enabled
            TXTPrefix.Enabled = Enabled
            TXTSufix.Enabled = Enabled
            TXTIncBy.Enabled = Enabled
            TXTMaximum.Enabled = Enabled
            TXTPresentYear.Enabled = Enabled
            TXTPresentMonth.Enabled = Enabled
            TXTFormatDigit.Enabled = Enabled
        Catch
            Throw
        End Try

    End Function
    Public Function FnEnableParentFrmBtnCtls(ByVal Enabled As Boolean)
        Try

            ' TAble:SAM_tSeqInitial

        Catch
            Throw
        End Try

    End Function
    Public Function FnEnableBtnCtls(ByVal Enabled As Boolean)
        Try

            ' TAble:SAM_tSeqInitial

        Catch
            Throw
        End Try

    End Function
    Public Function FnEnableParentFrmKeyCtls(ByVal Enabled As Boolean)
        Try

            ' TAble:SAM_tSeqInitial
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Only TXTPurpose is toggled here. DTXTPurpose keeps whatever enabled state it already has.
    ''' </summary>
    Public Function FnEnableKeyCtls(ByVal Enabled As Boolean)
        Try

            ' TAble:SAM_tSeqInitial
            TXTPurpose.Enabled = Enabled
        Catch
            Throw
        End Try
    End Function
    Public Function FnEnableParentFrmSubKeyCtls(ByVal Enabled As Boolean)
        Try

            ' TAble:SAM_tSeqInitial
        Catch
            Throw
        End Try

    End Function
    ''' <summary>
    ''' Toggles the find control next to TXTPurpose. The Class attribute is removed before it is
    ''' added again, so the control carries exactly one class: "find" when enabled and
    ''' "finddisabled" when not.
    ''' </summary>
    Public Function FnEnableSubKeyCtls(ByVal Enabled As Boolean)
        Try

            ' TAble:SAM_tSeqInitial
            TTFTXTPurpose.Disabled = Not Enabled
            TTFTXTPurpose.Attributes.Remove("Class")
            If Enabled Then
                TTFTXTPurpose.Attributes.Add("Class", "find")
            Else
                TTFTXTPurpose.Attributes.Add("Class", "finddisabled")
            End If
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

        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' When SetXml is True, copies the CtlName column of row 0 of TableName into Hdnxml. When it is
    ''' False, nothing happens. TableName must name an existing table that already has a row,
    ''' otherwise the lookup throws.
    ''' </summary>
    Public Function FnGetOrSetAddDet(ByVal CtlName As String, ByVal TableName As String, ByVal SetXml As Boolean)
        Try

            If SetXml Then
                Hdnxml.Value = dsFlds.Tables(TableName).Rows(0).Item(CtlName)
            End If
        Catch
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Resets the values in place rather than deleting rows. Row 0 therefore still exists in every
    ''' table afterwards, and the other methods index it directly. Text columns get "" and the grid
    ''' record count gets 0.
    ''' </summary>
    Public Function FnClearDataset()
        Try
            Dim tblNameRow As DataRow
            'Table:SAM_tSeqInitial
            If dsFlds.Tables("SAM_tSeqInitial").Rows.Count <= 0 Then
                tblNameRow = dsFlds.Tables("SAM_tSeqInitial").NewRow()
                dsFlds.Tables("SAM_tSeqInitial").Rows.Add(tblNameRow)
            End If
            With dsFlds.Tables("SAM_tSeqInitial").Rows(0)
                .Item("DPurpose") = ""
                .Item("Purpose") = ""
                .Item("Location") = ""
                .Item("InitialVal") = ""
                .Item("CurrentVal") = ""
                .Item("Prefix") = ""
                .Item("Sufix") = ""
                .Item("IncBy") = ""
                .Item("Maximum") = ""
                .Item("PresentYear") = ""
                .Item("PresentMonth") = ""
                .Item("FormatDigit") = ""
            End With
            'Table:TBLCONTROL
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                tblNameRow = dsFlds.Tables("TBLCONTROL").NewRow()
                dsFlds.Tables("TBLCONTROL").Rows.Add(tblNameRow)
            End If
            With dsFlds.Tables("TBLCONTROL").Rows(0)
                .Item("OprBrID") = ""
                .Item("GRDItems_GrdXml") = ""
                .Item("GRDItems_TotXml") = ""
                .Item("GRDItems_DelRows") = ""
                .Item("GRDItems_GridRecCnt") = 0
            End With
            'Table:TBLCONTROLDEF
            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                tblNameRow = dsFlds.Tables("TBLCONTROLDEF").NewRow()
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(tblNameRow)
            End If
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                .Item("HDU_PK_ID") = ""
                .Item("URL") = ""
                .Item("DynTlBrChange") = ""
                .Item("DisableAll") = ""
            End With
            'Table:TBLOMTASK
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                tblNameRow = dsFlds.Tables("TBLOMTASK").NewRow()
                dsFlds.Tables("TBLOMTASK").Rows.Add(tblNameRow)
            End If
            ProcClearOMTaskDS(dsFlds)
        Catch
            Throw
        End Try

    End Function


    ''' <summary>
    ''' Puts the page into key-entry or detail-entry mode. For example, with ShwNonKeyflds = True
    ''' the non-key fields and grid are enabled, TXTPurpose and its find control are disabled, and
    ''' focus goes to TXTLocation. With False the groups swap and focus goes to TXTPurpose. On a
    ''' child page the parent hooks always receive False. IsSetFocus = False skips moving focus.
    ''' </summary>
    Public Function FnShowNonKeyFlds(ByVal ShwNonKeyflds As Boolean, Optional ByVal IsSetFocus As Boolean = True)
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
            FnEnableCtls(ShwNonKeyflds)
            FnEnableSubCtls(ShwNonKeyflds)
            FnEnableKeyCtls(Not ShwNonKeyflds)
            FnEnableSubKeyCtls(Not ShwNonKeyflds)
            If IsSetFocus Then
                If ShwNonKeyflds Then
                    FnFocusToFirstCtl()
                Else
                    FnFocusToFirstKCtl()
                End If
                ' get the first control from your parent/primary key
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Sets focus on the first key field, and only when that field is enabled. Both branches behave
    ''' the same.
    ''' </summary>
    Public Function FnFocusToFirstKCtl()
        Try
            If IsChildPage Then
                If TXTPurpose.Enabled Then
                    SetFocus("TXTPurpose")
                End If
            Else
                If TXTPurpose.Enabled Then
                    SetFocus("TXTPurpose")
                End If
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' FnAssignToDataset must run first, so the serialized dataset carries what is on the screen
    ''' now. evDateTime is then stamped as the date in Global_asax.DateFormat, two spaces, and the
    ''' time of day. TimeSpan.ToString gives a time such as "14:05:09.1234567".
    ''' </summary>
    Public Function FnExecuteValues()
        Try
            FnAssignToDataset()

            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) + "  " + Now.TimeOfDay.ToString, False)
            Dim fMsgInfo() As String
            ' FnSetToDB returns a string array that needs at least two elements. Element 0 becomes
            ' this method's return value, and element 1 is passed back through FuncGetXMLString
            ' with dsFlds.
            fMsgInfo = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)

            objXmlMsg.FuncGetXMLString(fMsgInfo(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnExecuteValues = fMsgInfo(0)

            ' The task list runs only after the reply has been passed back, so evTaskName is read
            ' from the returned values rather than from the ones sent.
            FnExecuteTask()
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Follows the same sequence as FnExecuteValues: assign, stamp, FnSetToDB, pass back, run
    ''' tasks. Element 0 of the reply is returned.
    ''' </summary>
    Public Function FnPrintValues()
        Try
            FnAssignToDataset()

            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) + "  " + Now.TimeOfDay.ToString, False)
            Dim fMsgInfo() As String
            fMsgInfo = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(fMsgInfo(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnPrintValues = fMsgInfo(0)

            FnExecuteTask()
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Same round trip, but through FnCallFrmUIEvent, which also receives the name of the control
    ''' and the event that fired.
    ''' </summary>
    Public Function FnUIEventRtnFuncs(ByVal CtlName As String, ByVal EventName As String) As String
        Try
            FnAssignToDataset()

            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) + "  " + Now.TimeOfDay.ToString, False)
            Dim fMsgInfo() As String
            fMsgInfo = objOMan.FnCallFrmUIEvent(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), CtlName, EventName, blnAllowOverride)
            objXmlMsg.FuncGetXMLString(fMsgInfo(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnUIEventRtnFuncs = fMsgInfo(0)

            FnExecuteTask()
        Catch
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Does not call FnAssignToDataset, so it sends whatever dsFlds already holds, plus the fresh
    ''' evDateTime stamp.
    ''' </summary>
    Public Function FnPageInitFuncs() As String
        Try
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) + "  " + Now.TimeOfDay.ToString, False)
            Dim fMsgInfo() As String
            fMsgInfo = objOMan.FnInitPage(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(fMsgInfo(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnPageInitFuncs = fMsgInfo(0)

            FnExecuteTask()
        Catch
            Throw
        End Try

    End Function
    ''' <summary>
    ''' Splits a pipe-separated task list. For Value "A|B" and FnName "FnExecuteTasks" the result is
    ''' "FnExecuteTasks('A');FnExecuteTasks('B');". The return variable starts as Nothing, which VB
    ''' concatenates as "". With FnName "", each piece goes to FnExeCuteServerTasks and nothing is
    ''' returned. A trailing pipe, as in "A|", adds an empty entry that produces
    ''' "FnExecuteTasks('');".
    ''' </summary>
    Private Function FnSplitTaskGrp(ByVal Value As String, ByVal FnName As String) As String
        Try

            Dim strarray() As String = Split(Value, "|")
            Dim i, n As Integer
            n = strarray.Length - 1
            For i = 0 To n
                If FnName <> "" Then
                    FnSplitTaskGrp = FnSplitTaskGrp + FnName + "('" + strarray(i) + "');"
                Else
                    FnExeCuteServerTasks(strarray(i))
                End If
            Next

        Catch
            Throw

        End Try
    End Function

    ''' <summary>
    ''' Reads the task list from evTaskName and keeps it in ViewState. It then registers a client
    ''' script that calls FnExecuteTasks once per task, and runs the same tasks on the server
    ''' through FnSplitTaskGrp with an empty FnName. The return of that server pass, x, is
    ''' discarded. AsgnEntColintoStorage is called only after the server tasks have run.
    ''' </summary>
    Public Function FnExecuteTask(Optional ByVal IsFromPB As Boolean = False) As String
        Try
            ViewState("ScrTaskName") = FnRtnColValue("evTaskName")
            ' When the task list is empty, no script is registered, no server tasks run and
            ' storage is not updated.
            If ViewState("ScrTaskName") <> "" Then
                Dim strscript, x As String
                strscript = "<SCRIPT language='javascript'>" + FnSplitTaskGrp(ViewState("ScrTaskName"), "FnExecuteTasks") + "</SCRIPT>"
                ' IsFromPB picks the script key. RegisterStartupScript keeps only the first block
                ' registered under a key in a request, so the two keys let both blocks be emitted
                ' in the same request.
                If Not IsFromPB Then
                    RegisterStartupScript("ExecuteTask", strscript)
                Else
                    RegisterStartupScript("DefaultExecuteTask", strscript)
                End If
                x = FnSplitTaskGrp(ViewState("ScrTaskName"), "")
                AsgnEntColintoStorage()
            End If
        Catch
            Throw
        End Try
    End Function

End Class
End Namespace
