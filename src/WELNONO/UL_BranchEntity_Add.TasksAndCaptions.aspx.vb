' Code-behind for a branch-entity entry page that keeps its field values in the dsFlds dataset and
' sends that dataset to objOMan as XML built by objXmlMsg. Each round trip runs in the same order:
' copy the screen into dsFlds (except on page init), stamp evDateTime, serialize ColnEntVar and
' dsFlds, call objOMan, and pass the returned XML back to FuncGetXMLString with dsFlds. After
' that, FnExecuteTask reads evTaskName. It then emits a client script that calls FnExecuteTasks
' for each pipe-separated task and runs each task on the server. FnXMLforCaption supplies display
' captions keyed by the same field names.
Imports WELNONOFRW.FRW.TTXMLMessage

Namespace WELNONO
Partial Class UL_BranchEntity_Add
    Inherits System.Web.UI.Page

    'Clears all datasets manipulated inn this page
    Public Function FnClearDataset()
        ' Resets the page dataset for a fresh entry. Each table must already exist in dsFlds,
        ' because a missing table name yields Nothing and the first Rows access would throw.
        Try
            Dim drw As DataRow

            ' Rows(0) on an empty table throws IndexOutOfRangeException, so one blank row is added
            ' first. The same guard precedes every table below.
            If dsFlds.Tables("SAM_tBrMst").Rows.Count <= 0 Then
                drw = dsFlds.Tables("SAM_tBrMst").NewRow()
                dsFlds.Tables("SAM_tBrMst").Rows.Add(drw)
            End If


            With dsFlds.Tables("SAM_tBrMst").Rows(0)
                ' Fields are set to empty strings, not DBNull, so later reads of these columns
                ' return text. Only row 0 is reset; any extra rows are left untouched.
                .Item("DBrId") = ""
                .Item("BrId") = ""
                .Item("BrName") = ""
                .Item("AlterBrId") = ""
                .Item("BrType") = ""
                .Item("Category") = ""
                .Item("Grade") = ""
                .Item("TBAType") = ""
                .Item("IsParent") = ""
                .Item("HLevel") = ""
                .Item("LowLevel") = ""
                .Item("BrRefCode") = ""
                .Item("BrLimit") = ""
                .Item("BrLCy") = ""
                .Item("BrMICR") = ""
                .Item("StatutoryId") = ""
                .Item("BrManager") = ""
                .Item("Designation") = ""
                .Item("DtofBegin") = ""

                .Item("StatFlg") = ""

            End With


            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                drw = dsFlds.Tables("TBLCONTROL").NewRow()
                dsFlds.Tables("TBLCONTROL").Rows.Add(drw)
            End If


            With dsFlds.Tables("TBLCONTROL").Rows(0)
                .Item("OprBrID") = ""
                .Item("IsAddControl") = ""
                .Item("IsReadOnly") = ""
            End With


            If dsFlds.Tables("SAM_tAddDetl").Rows.Count <= 0 Then
                drw = dsFlds.Tables("SAM_tAddDetl").NewRow()
                dsFlds.Tables("SAM_tAddDetl").Rows.Add(drw)
            End If


            With dsFlds.Tables("SAM_tAddDetl").Rows(0)
                .Item("ADDRESS") = ""

            End With


            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                drw = dsFlds.Tables("TBLCONTROLDEF").NewRow()
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(drw)
            End If


            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                .Item("HDU_PK_ID") = ""
                .Item("URL") = ""
                .Item("DynTlBrChange") = ""
                .Item("DisableAll") = ""
            End With






            ' Only the row is guaranteed here; clearing TBLOMTASK's columns is left to
            ' ProcClearOMTaskDS.
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                drw = dsFlds.Tables("TBLOMTASK").NewRow()
                dsFlds.Tables("TBLOMTASK").Rows.Add(drw)
            End If

            ProcClearOMTaskDS(dsFlds)
        Catch
            ' A bare Throw rethrows the same exception with its stack trace intact. Every method
            ' in this file uses this pattern, so callers see the original error.
            Throw
        End Try
    End Function

    'Purpose: Function to show/Hide non key fields 
    Public Function FnShowNonKeyFlds(ByVal ShwNonKeyflds As Boolean, Optional ByVal IsSetFocus As Boolean = True)
        ' Switches the form between key entry and detail entry. The key controls always take the
        ' opposite state to the non-key controls.
        Try
            ' On a child page, every parent-frame control group is disabled whatever the flag is,
            ' so only this page's own controls can be edited.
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
            ' With ShwNonKeyflds True, focus goes to the first non-key control; otherwise it goes
            ' back to the key field.
            If IsSetFocus = True Then
                If ShwNonKeyflds = True Then
                    FnFocusToFirstCtl()
                Else
                    FnFocusToFirstKCtl()
                End If
            End If
        Catch
            Throw
        End Try
    End Function

    'Purpose: Function to set focus to first key ctl
    Public Function FnFocusToFirstKCtl()
        ' Both branches do the same thing. Focus is set only while TXTBrId is enabled, so after
        ' FnShowNonKeyFlds(True) disables the key controls no focus call is made.
        Try
            If IsChildPage Then


                If TXTBrId.Enabled = True Then SetFocus("TXTBrId")

            Else


                If TXTBrId.Enabled = True Then SetFocus("TXTBrId")

            End If
        Catch
            Throw
        End Try
    End Function

    'Purpose: Function to set values from screen to xml dataset
    Public Function FnExecuteValues()
        ' Screen values must reach dsFlds before FuncSetXMLString serializes it, so
        ' FnAssignToDataset runs first. FnExecuteTask runs last because it reads evTaskName from
        ' data that may have been refreshed by the returned XML.
        Try


            FnAssignToDataset()

            'Adds event time and date
            FnChangeColValues("evDateTime", CStr((Format(Now.Date, Global_asax.DateFormat)) & "  " & (Now.TimeOfDay().ToString)), False)

            Dim str(1) As String
            ' The declared two-slot array is replaced by the array FnSetToDB returns. Element 0
            ' becomes this function's result and element 1 is the XML handed back to
            ' FuncGetXMLString along with dsFlds.
            str = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(str(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnExecuteValues = str(0)
            'Code to add begin ends to execute tasks in OMTask Screen
            FnExecuteTask()
            'Code to add begin ends to execute tasks in OMTask Screen

        Catch
            Throw
        End Try


    End Function

    'Purpose: Function to set values from screen to xml dataset
    Public Function FnPrintValues()
        ' Runs the same steps as FnExecuteValues, including the FnSetToDB call and the task
        ' execution at the end.
        Try


            FnAssignToDataset()
            FnChangeColValues("evDateTime", CStr((Format(Now.Date, Global_asax.DateFormat)) & "  " & (Now.TimeOfDay().ToString)), False)

            Dim str(1) As String
            str = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(str(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnPrintValues = str(0)
            'Code to add begin ends to execute tasks in OMTask Screen
            FnExecuteTask()
            'Code to add begin ends to execute tasks in OMTask Screen

        Catch
            Throw
        End Try


    End Function
    ''' <summary>
    ''' Sends the dataset together with the name of the control and the event that fired to
    ''' FnCallFrmUIEvent. The result and the task handling follow the same pattern as
    ''' FnExecuteValues.
    ''' </summary>
    Public Function FnUIEventRtnFuncs(ByVal CtlName As String, ByVal EventName As String) As String
        Try


            FnAssignToDataset()
            FnChangeColValues("evDateTime", CStr((Format(Now.Date, Global_asax.DateFormat)) & "  " & (Now.TimeOfDay().ToString)), False)

            Dim str() As String
            str = objOMan.FnCallFrmUIEvent(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), CtlName, EventName, blnAllowOverride)
            objXmlMsg.FuncGetXMLString(str(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnUIEventRtnFuncs = str(0)
            'Code to add begin ends to execute tasks in OMTask Screen
            FnExecuteTask()
            'Code to add begin ends to execute tasks in OMTask Screen

        Catch
            Throw
        End Try
    End Function

    'Function executes any any initpage related functionalities
    Public Function FnPageInitFuncs() As String
        Try


            ' Unlike the other round trips, page init does not call FnAssignToDataset, so dsFlds
            ' goes out as it stands. The timestamp is the date in Global_asax.DateFormat, two
            ' spaces, then TimeOfDay text such as 14:05:09.1234567.
            FnChangeColValues("evDateTime", CStr((Format(Now.Date, Global_asax.DateFormat)) & "  " & (Now.TimeOfDay().ToString)), False)
            Dim str(1) As String
            str = objOMan.FnInitPage(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(str(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnPageInitFuncs = str(0)

            'Code to add begin ends to execute tasks in OMTask Screen
            FnExecuteTask()
            'Code to add begin ends to execute tasks in OMTask Screen

        Catch
            Throw
        End Try

    End Function
    'Code to add begin ends to execute tasks in OMTask Screen
    Private Function FnSplitTaskGrp(ByVal Value As String, ByVal FnName As String) As String
        ' Splits Value on ChrW(124), the pipe character. With FnName "FnExecuteTasks" and Value
        ' "A|B" the result is "FnExecuteTasks('A');FnExecuteTasks('B');". With an empty FnName,
        ' each piece is passed to FnExeCuteServerTasks instead and the result stays Nothing.
        Try
            'Function to split the values
            Dim intI As Integer
            Dim strTempArr() As String
            strTempArr = Split(Value, Global.Microsoft.VisualBasic.ChrW(124))
            For intI = 0 To strTempArr.Length - 1
                If Not (FnName = "") Then
                    ' The return variable starts as Nothing, which VB concatenation treats as an
                    ' empty string, so the first piece needs no special case.
                    FnSplitTaskGrp = FnSplitTaskGrp & FnName & "('" & strTempArr(intI) & "');"
                Else
                    FnExeCuteServerTasks(strTempArr(intI))
                End If
            Next
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Runs whatever tasks the last round trip left in evTaskName. The value is cached in ViewState
    ''' so it survives into the next postback. The returned string is never assigned.
    ''' </summary>
    Public Function FnExecuteTask(Optional ByVal IsFromPB As Boolean = False) As String
        Try


            ViewState("ScrTaskName") = FnRtnColValue("evTaskName")


            If ViewState("ScrTaskName") <> "" Then
                Dim StrTR As String = "<SCRIPT language='javascript'>" & FnSplitTaskGrp(CStr(ViewState("ScrTaskName")), "FnExecuteTasks") & "</SCRIPT>"
                If IsFromPB = False Then
                    ' RegisterStartupScript emits a key only once per request, so a separate key
                    ' lets a call with IsFromPB set add its script even when "ExecuteTask" is
                    ' already registered.
                    RegisterStartupScript("ExecuteTask", StrTR)
                Else
                    RegisterStartupScript("DefaultExecuteTask", StrTR)
                End If
                ' A second split runs the same task list on the server after the client script is
                ' queued. AsgnEntColintoStorage then copies the entity variables into session
                ' storage, but only when tasks were present.
                FnSplitTaskGrp(CStr(ViewState("ScrTaskName")), "")
                'Assign Entvariables into session storage
                AsgnEntColintoStorage()
            End If
        Catch
            Throw
        End Try
    End Function
    'Code to add begin ends to execute tasks in OMTask Screen

    Public Function FnXMLforCaption() As String
        ' Returns a fixed XML list of 24 Table entries, each pairing a PageCtlName with its
        ' caption. The list covers every field cleared in FnClearDataset from SAM_tBrMst,
        ' TBLCONTROL and SAM_tAddDetl except DBrId, plus PGCaption for the page title. A new field
        ' needs an entry here to get a caption.
        Try
            Return "<DETAIL>  " & _
"<Table>    " & _
"<PageCtlName>ADDRESS</PageCtlName>    " & _
"<PageCtlCaption>Address</PageCtlCaption>  " & _
"</Table>  " & _
"<Table>    " & _
"<PageCtlName>AlterBrId</PageCtlName>    " & _
"<PageCtlCaption>Alter Branch ID</PageCtlCaption>  " & _
"</Table>  " & _
"<Table>    " & _
"<PageCtlName>BrId</PageCtlName>    " & _
"<PageCtlCaption>Branch ID</PageCtlCaption>  " & _
"</Table>  " & _
"<Table>    " & _
"<PageCtlName>BrLCy</PageCtlName>    " & _
"<PageCtlCaption>Branch LCy</PageCtlCaption>  " & _
"</Table>  " & _
"<Table>    " & _
"<PageCtlName>BrLimit</PageCtlName>    " & _
"<PageCtlCaption>Branch Limit</PageCtlCaption>  " & _
"</Table>  " & _
"<Table>    " & _
"<PageCtlName>BrManager</PageCtlName>    " & _
"<PageCtlCaption>Branch Manager</PageCtlCaption>  " & _
"</Table>  " & _
"<Table>    " & _
"<PageCtlName>BrMICR</PageCtlName>    " & _
"<PageCtlCaption>Branch MICR</PageCtlCaption>  " & _
"</Table>  " & _
"<Table>    " & _
"<PageCtlName>BrName</PageCtlName>    " & _
"<PageCtlCaption>Branch Name</PageCtlCaption>  " & _
"</Table>  " & _
"<Table>    " & _
"<PageCtlName>BrRefCode</PageCtlName>    " & _
"<PageCtlCaption>Branch Reference Code</PageCtlCaption>  " & _
"</Table>  " & _
"<Table>    " & _
"<PageCtlName>BrType</PageCtlName>    " & _
"<PageCtlCaption>Branch Type</PageCtlCaption>  " & _
"</Table>  " & _
"<Table>    " & _
"<PageCtlName>Category</PageCtlName>    " & _
"<PageCtlCaption>Category</PageCtlCaption>  " & _
"</Table>  " & _
"<Table>    " & _
"<PageCtlName>Designation</PageCtlName>    " & _
"<PageCtlCaption>Designation</PageCtlCaption>  " & _
"</Table>  " & _
"<Table>    " & _
"<PageCtlName>DtofBegin</PageCtlName>    " & _
"<PageCtlCaption>Date of Begin</PageCtlCaption>  " & _
"</Table>  " & _
"<Table>    " & _
"<PageCtlName>Grade</PageCtlName>    " & _
"<PageCtlCaption>Grade</PageCtlCaption>  " & _
"</Table>  " & _
"<Table>    " & _
"<PageCtlName>HLevel</PageCtlName>    " & _
"<PageCtlCaption>High Level</PageCtlCaption>  " & _
"</Table>  " & _
"<Table>    " & _
"<PageCtlName>IsAddControl</PageCtlName>    " & _
"<PageCtlCaption>IsAddControl</PageCtlCaption>  " & _
"</Table>  " & _
"<Table>    " & _
"<PageCtlName>IsParent</PageCtlName>    " & _
"<PageCtlCaption>IsParent</PageCtlCaption>  " & _
"</Table>  " & _
"<Table>    " & _
"<PageCtlName>IsReadOnly</PageCtlName>    " & _
"<PageCtlCaption>IsReadOnly</PageCtlCaption>  " & _
"</Table>  " & _
"<Table>    " & _
"<PageCtlName>LowLevel</PageCtlName>    " & _
"<PageCtlCaption>Low Level</PageCtlCaption>  " & _
"</Table>  " & _
"<Table>    " & _
"<PageCtlName>OprBrID</PageCtlName>    " & _
"<PageCtlCaption>OprBrID</PageCtlCaption>  " & _
"</Table>  " & _
"<Table>    " & _
"<PageCtlName>PGCaption</PageCtlName>    " & _
"<PageCtlCaption>Branch Entity</PageCtlCaption>  " & _
"</Table>  " & _
"<Table>    " & _
"<PageCtlName>StatFlg</PageCtlName>    " & _
"<PageCtlCaption>StatFlg</PageCtlCaption>  " & _
"</Table>  " & _
"<Table>    " & _
"<PageCtlName>StatutoryId</PageCtlName>    " & _
"<PageCtlCaption>Statutory ID</PageCtlCaption>  " & _
"</Table>  " & _
"<Table>    " & _
"<PageCtlName>TBAType</PageCtlName>    " & _
"<PageCtlCaption>TBA Type</PageCtlCaption>  " & _
"</Table></DETAIL>"
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Receives one pipe-separated task name at a time from FnSplitTaskGrp when it is called with
    ''' an empty FnName.
    ''' </summary>
    Private Function FnExeCuteServerTasks(ByVal TaskName As String)
        Select Case TaskName
            'TaskCase:
        End Select
    End Function
    'Code to add begin ends to execute tasks in OMTask Screen

End Class
End Namespace
