Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Imports WELNONOFRW.FRW
Imports WELNONO.SAM.OM

Namespace WELNONO
Partial Public Class UL_UIMapping_View
    Inherits System.Web.UI.Page

#Region "Global Area"

#End Region

#Region "Event Procedures"

#End Region

#Region "User Defined Functions"

#Region "Extra Funtions"

    ''' Disables  Parent form Key Fields including subform
    Function FnEnableParentFrmKeyCtls(ByVal Enabled As Boolean) '5
        Try

        Catch ex As Exception
            Throw
        End Try
    End Function


    Function FnEnableKeyCtls(ByVal Enabled As Boolean) '6
        Try
            TXTScrId.Enabled = Enabled
        Catch ex As Exception
            Throw
        End Try
    End Function

    ' Disables  Parent form Key Sub Fields including subform
    Function FnEnableParentFrmSubKeyCtls(ByVal Enabled As Boolean) '7
        Try

        Catch ex As Exception
            Throw
        End Try
    End Function

    Function FnEnableSubKeyCtls(ByVal Enabled As Boolean) '8
        Try
            ' The button is turned off when the key fields are locked, so no new lookup can start.
            TTFTXTScrId.Disabled = Not Enabled
            ' The old class is removed first so the button ends up with exactly one of the two
            ' styles.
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

    Function FnEnableParentFrmSubCtls(ByVal Enabled As Boolean) '11
        Try

        Catch ex As Exception
            Throw
        End Try
    End Function

    Function FnEnableSubCtls(ByVal Enabled As Boolean) '12
        Try

        Catch ex As Exception
            Throw
        End Try
    End Function

    Function FnGetOrSetAddDet(ByVal CtlName As String, ByVal TableName As String, ByVal SetXml As Boolean) '15
        Try
            If SetXml = True Then

                ' Only the set direction does anything; with SetXml False the hidden field and
                ' dataset are left alone. Row 0 of the table must exist, which FnClearDataset
                ' ensures.
                Hdnxml.Value = dsFlds.Tables(TableName).Rows(0)(CtlName)


            End If

        Catch ex As Exception
            Throw
        End Try
    End Function

    Function FnClearDataset()
        ' Each table named below must already exist in dsFlds, or its lookup fails and the
        ' exception is passed on.
        Try
            'This Function is used to initiate the Dataset variables whenever necessary if
            'A new empty Dataset is to be used the Dataset is filled with a blank row
            'So that any assignment to the Dataset does not generate an error
            If dsFlds.Tables("SAM_tBusnsOprtnUIMapng").Rows.Count() <= 0 Then
                Dim drSAM_tBusnsOprtnUIMapng As DataRow = dsFlds.Tables("SAM_tBusnsOprtnUIMapng").NewRow
                dsFlds.Tables("SAM_tBusnsOprtnUIMapng").Rows.Add(drSAM_tBusnsOprtnUIMapng)
            End If
            ' Only row 0 is blanked; any further rows are kept as they are.
            With dsFlds.Tables("SAM_tBusnsOprtnUIMapng").Rows(0)
                .Item("DScrId") = ""
                .Item("ScrId") = ""
                .Item("ShowApprop") = ""
                .Item("WOAcct") = ""
                .Item("ChlnPrnt") = ""
                .Item("AutoCr") = ""
            End With

            If dsFlds.Tables("TBLCONTROL").Rows.Count() <= 0 Then
                Dim drTBLCONTROL As DataRow = dsFlds.Tables("TBLCONTROL").NewRow
                dsFlds.Tables("TBLCONTROL").Rows.Add(drTBLCONTROL)
            End If
            ' The grid record count is set to the number 0, not an empty string, unlike the other
            ' fields.
            With dsFlds.Tables("TBLCONTROL").Rows(0)
                .Item("Details_GrdXml") = ""
                .Item("Details_TotXml") = ""
                .Item("Details_DelRows") = ""
                .Item("Details_GridRecCnt") = 0
            End With

            If dsFlds.Tables("SAM_tUIMapping").Rows.Count() <= 0 Then
                Dim drSAM_tUIMapping As DataRow = dsFlds.Tables("SAM_tUIMapping").NewRow
                dsFlds.Tables("SAM_tUIMapping").Rows.Add(drSAM_tUIMapping)
            End If
            With dsFlds.Tables("SAM_tUIMapping").Rows(0)
                .Item("Pk_Id") = ""
            End With

            If dsFlds.Tables("SAM_tBusnsOprtnMst").Rows.Count() <= 0 Then
                Dim drSAM_tBusnsOprtnMst As DataRow = dsFlds.Tables("SAM_tBusnsOprtnMst").NewRow
                dsFlds.Tables("SAM_tBusnsOprtnMst").Rows.Add(drSAM_tBusnsOprtnMst)
            End If
            With dsFlds.Tables("SAM_tBusnsOprtnMst").Rows(0)
                .Item("OprtnId") = ""
                .Item("OprtnName") = ""
            End With

            If dsFlds.Tables("SAM_tBusnsOprtnDetls").Rows.Count() <= 0 Then
                Dim drSAM_tBusnsOprtnDetls As DataRow = dsFlds.Tables("SAM_tBusnsOprtnDetls").NewRow
                dsFlds.Tables("SAM_tBusnsOprtnDetls").Rows.Add(drSAM_tBusnsOprtnDetls)
            End If
            With dsFlds.Tables("SAM_tBusnsOprtnDetls").Rows(0)
                .Item("OptnID") = ""
                .Item("GLHeadName") = ""
            End With

            If dsFlds.Tables("SAM_tBusnsSetlmntOptns").Rows.Count() <= 0 Then
                Dim drSAM_tBusnsSetlmntOptns As DataRow = dsFlds.Tables("SAM_tBusnsSetlmntOptns").NewRow
                dsFlds.Tables("SAM_tBusnsSetlmntOptns").Rows.Add(drSAM_tBusnsSetlmntOptns)
            End If
            With dsFlds.Tables("SAM_tBusnsSetlmntOptns").Rows(0)
                .Item("SetlmntId") = ""
                .Item("SetlmntGlHeadName") = ""
            End With

            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count() <= 0 Then
                Dim drTBLCONTROLDEF As DataRow = dsFlds.Tables("TBLCONTROLDEF").NewRow
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(drTBLCONTROLDEF)
            End If
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                .Item("HDU_PK_ID") = ""
            End With

            ' The task table only gets a row here; its fields are cleared by ProcClearOMTaskDS.
            If dsFlds.Tables("TBLOMTASK").Rows.Count() <= 0 Then
                Dim drTBLOMTASK As DataRow = dsFlds.Tables("TBLOMTASK").NewRow
                dsFlds.Tables("TBLOMTASK").Rows.Add(drTBLOMTASK)
            End If
            ProcClearOMTaskDS(dsFlds)
        Catch ex As Exception
            Throw
        End Try
    End Function

    ' Procedure to Show the Non Key Fields 
    Function FnShowNonKeyFlds(ByVal ShwNonKeyflds As Boolean, Optional ByVal IsSetFocus As Boolean = True)
        Try
            ' If the page is subheader page then All Key and Non key Index return this 

            If IsChildPage Then
                ' On a child page every parent-form control stays locked, whatever mode is asked
                ' for.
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

            ' Key fields are always the opposite of the detail fields: once a record is open its
            ' key can't be edited, and while a key is being entered the details can't be.
            FnEnableCtls(ShwNonKeyflds)
            FnEnableSubCtls(ShwNonKeyflds)
            FnEnableKeyCtls(Not ShwNonKeyflds)

            FnEnableSubKeyCtls(Not ShwNonKeyflds)

            ' Focus to first control in first added screen if the below flag is true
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
    ' Procedure to Focus the First Key Control
    Function FnFocusToFirstKCtl()
        Try
            If IsChildPage Then
                ' Focus is set only when the field is enabled, because a disabled control can't
                ' take focus.
                If TXTScrId.Enabled = True Then SetFocus("TXTScrId")
            Else
                If TXTScrId.Enabled = True Then SetFocus("TXTScrId")
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    ' To Execute the Values entered in UI Control for getting outputs
    Function FnExecuteValues() '10
        Try

            ' Control values must be copied into the dataset first, or the business layer would
            ' get the values from before this entry.
            FnAssignToDataset()
            'This Value is Assigned to column event so as to know the excution time 

            FnChangeColValues("evDateTime", Format(Now.Date, gc_strTTDateFrmat) & "  " & Now.TimeOfDay.ToString, False) '1

            ' Element 0 is the status text returned to the caller; element 1 is the XML loaded
            ' back into dsFlds.
            Dim strMsg() As String
            'To copare the values At DataFactory level
            strMsg = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            ' Loading the reply overwrites the dataset, so evTaskName read by FnExecuteTask comes
            ' from this reply.
            objXmlMsg.FuncGetXMLString(strMsg(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)

            'Set the status message and dispaly the status

            FnExecuteValues = strMsg(0)

            ' Must follow the reload above so the tasks from this reply are the ones run.
            FnExecuteTask()
        Catch ex As Exception
            Throw
        End Try
    End Function

    'Purpose : To execute UI Events functions and get the Data from Access Layer and execute Tasks.
    Function FnUIEventRtnFuncs(ByVal CtlName As String, ByVal EventName As String) As String '38
        Try
            FnAssignToDataset()
            ' This Value is Assigned to column event so as to know the excution time 
            FnChangeColValues("evDateTime", Format(Now.Date, gc_strTTDateFrmat) & "  " & Now.TimeOfDay.ToString, False) '1

            Dim strMsg() As String
            'To copare the values At DataFactory level
            strMsg = objOMan.FnCallFrmUIEvent(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), CtlName, EventName)

            objXmlMsg.FuncGetXMLString(strMsg(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)

            'Set the status message and dispaly the status

            FnUIEventRtnFuncs = strMsg(0)

            FnExecuteTask()
        Catch ex As Exception
            Throw
        End Try

    End Function

    ' Purpose : To execute Page Init functions which occurs at Load and Get the Data Set from the Data Access Layer
    Function FnPageInitFuncs() As String '20
        Try
            ' This Value is Assigned to column event so as to know the excution time
            FnChangeColValues("evDateTime", Format(Now.Date, gc_strTTDateFrmat) & "  " & Now.TimeOfDay.ToString, False) '1


            Dim strMsg() As String
            ' Unlike the other calls, no control values are copied in first; the dataset is sent
            ' as it stands.
            strMsg = objOMan.FnInitPage(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg))
            objXmlMsg.FuncGetXMLString(strMsg(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)

            'Set the status message and Dispaly the status
            FnPageInitFuncs = strMsg(0)

            FnExecuteTask()
        Catch ex As Exception
            Throw
        End Try
    End Function

    Private Function FnSplitTaskGrp(ByVal Value As String, ByVal FnName As String) As String
        Try
            Dim Update As Integer
            ' Entries are separated by "|"; each one is handled on its own, in the order received.
            Dim TaskName() As String = Split(Value, "|")

            ' Splitting Each task into separate rows
            For Update = 0 To TaskName.Length - 1
                ' split the each task as Task name and Task value
                ' Eg AddError#Saving of Group Failed
                ' TaskName = Addrow   TaskValue = Saving of Group Failed
                If FnName <> "" Then
                    ' With a function name, "A|B" and FnExecuteTasks give
                    ' "FnExecuteTasks('A');FnExecuteTasks('B');", and that script text is
                    ' returned.
                    FnSplitTaskGrp = FnSplitTaskGrp & FnName & "('" & TaskName(Update) & "');"
                Else
                    ' With no function name, nothing is returned and each task goes to the
                    ' server-side handler instead.
                    FnExeCuteServerTasks(TaskName(Update))
                End If
            Next

        Catch ex As Exception
            Throw
        End Try
    End Function

    ' Executes Client Tasks hence TaskFunctions are used and after execution pass Storage
    Function FnExecuteTask(Optional ByVal IsFromPB As Boolean = False) As String
        Try
            ViewState("ScrTaskName") = FnRtnColValue("evTaskName")
            ' Only runs when the returned data names at least one task; otherwise no script is
            ' registered and storage is left unchanged.
            If ViewState("ScrTaskName") <> "" Then
                ' The client calls are built from the same task list that the server handles
                ' below, so both sides act on the same tasks.
                Dim JavaScriptTaskFns As String = "<SCRIPT language='javascript'>" & FnSplitTaskGrp(ViewState("ScrTaskName"), "FnExecuteTasks") & "</SCRIPT>"

                ' Registering the Startup Script In Postback
                ' Calling from the UI event So need to register the Script on post back 
                If IsFromPB = False Then
                    ' UI events and page load register under different keys, so each of the two
                    ' scripts can be registered once without the other replacing it.
                    RegisterStartupScript("ExecuteTask", JavaScriptTaskFns)
                Else
                    ' Calling from the Page Load So need to register the Script as Default 
                    RegisterStartupScript("DefaultExecuteTask", JavaScriptTaskFns)
                End If


                ' Server-side tasks run after the client script is queued, but the browser runs
                ' that script only once the page reaches it.
                FnSplitTaskGrp(ViewState("ScrTaskName"), "")

                'To set the the entered value as stored values like  old xml and setting the grid ideal 
                'It is used to check wheather the val is changed or not whenever we comes back to the page
                AsgnEntColintoStorage()
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    ' Purpose : To get the Caption of the controls in the Page which will be used to prepare the Validations
    Function FnXMLforCaption() As String
        ' Each entry maps a control name to the caption shown in validation messages; a control
        ' missing from this list has no caption here.
        Try
            ' Returning the XML 
            Return "<DETAIL>  <Table>    <PageCtlName>AutoCr</PageCtlName>    <PageCtlCaption>AutoCr</PageCtlCaption>  </Table>  <Table>    <PageCtlName>ChlnPrnt</PageCtlName>    <PageCtlCaption>Challan Printing</PageCtlCaption>  </Table>  <Table>    <PageCtlName>Details</PageCtlName>    <PageCtlCaption>Details</PageCtlCaption>  </Table>  <Table>    <PageCtlName>GLHeadName</PageCtlName>    <PageCtlCaption>Option Name</PageCtlCaption>  </Table>  <Table>    <PageCtlName>OprtnId</PageCtlName>    <PageCtlCaption>Operation ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>OprtnName</PageCtlName>    <PageCtlCaption>Operation Name</PageCtlCaption>  </Table>  <Table>    <PageCtlName>OptnID</PageCtlName>    <PageCtlCaption>Option ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>PGCaption</PageCtlName>    <PageCtlCaption>Business Operations UI Mapping</PageCtlCaption>  </Table>  <Table>    <PageCtlName>Pk_Id</PageCtlName>    <PageCtlCaption>Pk_Id</PageCtlCaption>  </Table>  <Table>    <PageCtlName>ScrId</PageCtlName>    <PageCtlCaption>Screen ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>SetlmntGlHeadName</PageCtlName>    <PageCtlCaption>Settlement Name</PageCtlCaption>  </Table>  <Table>    <PageCtlName>SetlmntId</PageCtlName>    <PageCtlCaption>Settlement ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>ShowApprop</PageCtlName>    <PageCtlCaption>ShowApprop</PageCtlCaption>  </Table>  <Table>    <PageCtlName>WOAcct</PageCtlName>    <PageCtlCaption>Without Acct Id</PageCtlCaption>  </Table></DETAIL>"
        Catch ex As Exception
            Throw
        End Try

    End Function

    Private Function FnExeCuteServerTasks(ByVal TaskName As String)

    End Function

#End Region

#End Region

End Class
End Namespace
