Imports TTSelector.FRW
Imports TTDateWeb
Imports TTDataAccess.FRW.Resources
Imports System.Web.UI
Imports TTXMLMessage = WELNONOFRW.FRW.TTXMLMessage
Imports System.Data
Imports WELNONOFRW.FRW
Imports OM_SysAdmin
Imports DAL_SysAdmin
Imports WELNONOFRW.FRW.TTDataSupport
Imports WELNONO
Imports WELNONOFRW.FRW.TTXMLLibrary

Namespace WELNONO
Partial Public Class UL_ChrgBOLnk_Add
    Inherits System.Web.UI.Page

#Region " Declarations "
    'Declare an object for purposes of manipulating the XML string that is sent from the server
    'Declare a dimensioned variable as a Collection
    'Declare an object for the Model Manager class
#End Region

#Region "Clear Fields "
    ''' <summary>
    ''' Resets row 0 of each table the page uses. A table with no rows gets one first, because every
    ''' later step indexes Rows(0) directly. Rows after the first are left untouched.
    ''' </summary>
    Function FnClearDataset()
        Dim dr As DataRow
        Dim drNew As DataRow
        Dim drControl As DataRow
        Dim drNewControl As DataRow
        Dim drBusOpr As DataRow
        Dim drNewBusOpr As DataRow
        Dim drControlDef As DataRow
        Dim drNewControlDef As DataRow
        Dim drNewOMTask As DataRow

        Try
            If dsFlds.Tables("SAM_tChrgBOLnk").Rows.Count <= 0 Then
                drNew = dsFlds.Tables("SAM_tChrgBOLnk").NewRow
                dsFlds.Tables("SAM_tChrgBOLnk").Rows.Add(drNew)
            End If
            dr = dsFlds.Tables("SAM_tChrgBOLnk").Rows(0)
            With dr
                .Item("DPrdID") = ""
                .Item("PrdID") = ""
                .Item("DPrdChrgID") = ""
                .Item("PrdChrgID") = ""
                .Item("UIMapID") = ""
                .Item("DChrgBOID") = ""
                .Item("ChrgBOID") = ""
                .Item("AcctID") = ""
                .Item("AllowSingleTime") = ""
                .Item("IsAdjChrg") = ""
                .Item("AppAcctSPName") = ""
                .Item("YrsCalcSPName") = ""
                .Item("MnsCalcSPName") = ""
                .Item("AmtCalcSPName") = ""
                .Item("DaysCalcSPName") = ""
            End With

            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                drNewControl = dsFlds.Tables("TBLCONTROL").NewRow
                dsFlds.Tables("TBLCONTROL").Rows.Add(drNewControl)
            End If

            drControl = dsFlds.Tables("TBLCONTROL").Rows(0)

            With drControl

                .Item("ChrgDetls_GrdXml") = ""
                .Item("ChrgDetls_TotXml") = ""
                .Item("ChrgDetls_DelRows") = ""
                ' The record count is reset to the number 0, while every other column is reset to
                ' an empty string.
                .Item("ChrgDetls_GridRecCnt") = 0

                .Item("OprBrID") = ""

            End With

            If dsFlds.Tables("SAM_tChargeEntity").Rows.Count <= 0 Then
                ' drNewBusOpr and drBusOpr are reused for both SAM_tChargeEntity and
                ' SAM_tBusnsOprtnUIMapng. Each one is reassigned before use.
                drNewBusOpr = dsFlds.Tables("SAM_tChargeEntity").NewRow
                dsFlds.Tables("SAM_tChargeEntity").Rows.Add(drNewBusOpr)
            End If

            drBusOpr = dsFlds.Tables("SAM_tChargeEntity").Rows(0)

            With drBusOpr
                .Item("DChargeId") = ""
                .Item("ChargeId") = ""
            End With

            If dsFlds.Tables("SAM_tBusnsOprtnUIMapng").Rows.Count <= 0 Then
                drNewBusOpr = dsFlds.Tables("SAM_tBusnsOprtnUIMapng").NewRow
                dsFlds.Tables("SAM_tBusnsOprtnUIMapng").Rows.Add(drNewBusOpr)
            End If

            drBusOpr = dsFlds.Tables("SAM_tBusnsOprtnUIMapng").Rows(0)

            With drBusOpr
                .Item("SetlmntId") = ""
            End With

            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                drNewControlDef = dsFlds.Tables("TBLCONTROLDEF").NewRow
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(drNewControlDef)
            End If

            drControlDef = dsFlds.Tables("TBLCONTROLDEF").Rows(0)

            With drControlDef
                .Item("HDU_PK_ID") = ""
                .Item("URL") = ""
                .Item("DynTlBrChange") = ""
                .Item("DisableAll") = ""
            End With

            ' TBLOMTASK only gets a blank row here. Its columns are cleared by ProcClearOMTaskDS,
            ' which needs the row to exist.
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                drNewOMTask = dsFlds.Tables("TBLOMTASK").NewRow
                dsFlds.Tables("TBLOMTASK").Rows.Add(drNewOMTask)
            End If

            ProcClearOMTaskDS(dsFlds)
        Catch ex As Exception
            Throw
        End Try

    End Function
#End Region

#Region "Enable Disable control based on Insert Update Delete"
    ''' <summary>
    ''' Key and non-key controls are always set to opposite states. When non-key fields are open for
    ''' entry, the key fields are locked, and the reverse.
    ''' </summary>
    Function FnShowNonKeyFlds(ByVal ShwNonKeyflds As Boolean, Optional ByVal IsSetFocus As Boolean = True)
        Try
            ' On a child page, every control of the parent form is disabled whatever ShwNonKeyflds
            ' is. Only a standalone page mirrors the same key and non-key split onto the parent
            ' controls.
            If IsChildPage = True Then
                FnEnableParentFrmCtls(False) 'This Function Enables/Disables NonKey Ctls of Parent Form
                FnEnableParentFrmSubCtls(False) 'This Function Enables/Disables Sub NonKey Controls of Parent Form
                FnEnableParentFrmKeyCtls(False) 'This Function Enables/Disables Key Ctls of Parent Form
                FnEnableParentFrmSubKeyCtls(False) 'This Function Enables/Disables Sub Key Controls of Parent Form
            Else
                FnEnableParentFrmCtls(ShwNonKeyflds) 'This Function Enables/Disables NonKey Ctls of Parent Form
                FnEnableParentFrmSubCtls(ShwNonKeyflds) 'This Function Enables/Disables Sub NonKey Controls of Parent Form
                FnEnableParentFrmKeyCtls(Not ShwNonKeyflds) 'This Function Enables/Disables Key Ctls of Parent Form
                FnEnableParentFrmSubKeyCtls(Not ShwNonKeyflds) 'This Function Enables/Disables Sub Key Controls of Parent Form
            End If
            FnEnableCtls(ShwNonKeyflds)
            FnEnableSubCtls(ShwNonKeyflds)
            FnEnableKeyCtls(Not ShwNonKeyflds)
            FnEnableSubKeyCtls(Not ShwNonKeyflds)
            ' Focus goes to the group that was just enabled. Pass IsSetFocus = False to leave
            ' focus where it is.
            If IsSetFocus = True Then
                If (ShwNonKeyflds = True) Then
                    FnFocusToFirstCtl()   'This Function Sets Focus to FirstNon-Key Control
                Else
                    FnFocusToFirstKCtl() ' This Sets Focus to the First Key control
                End If
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

#End Region

#Region "Set Focus To First Key Control"
    Function FnFocusToFirstKCtl()
        Try
            'If more than one key the Set Focus to be appropriately handled
            If IsChildPage Then
                ' Focus is moved only when the key box is enabled. Both branches currently treat
                ' TXTPrdID as the only key control.
                If TXTPrdID.Enabled Then
                    SetFocus("TXTPrdID")
                End If
            Else
                If TXTPrdID.Enabled Then
                    SetFocus("TXTPrdID")
                End If
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function
#End Region 'Purpose : Sets Foucs to the First Key Control.

#Region " Retrieve Data "
    ''' <summary>
    ''' Save path. The steps must run in this order: copy the UI into dsFlds, stamp evDateTime, send
    ''' the XML, parse the reply back into the same ColnEntVar and dsFlds, then run the returned
    ''' tasks. Element 0 of the reply is the error message id and element 1 is the XML.
    ''' </summary>
    Function FnExecuteValues()
        Dim strServerReturnedInfo(1) As String 'Array of Dimension 1 being declared to store information returned from Model Manager

        Try
            FnAssignToDataset() ' Assign the UI to the DataSet

            ' The following lines of code will default the current date of the client to the hidden column in ColnEntVar
            'FnChangeColValue changes the value of a particular column(which is passed as an argument to a function) for each row
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)

            'Send the XML string to the FnSetToDB function of the Model Manager, 
            'and the returned XML is stored in the string.
            strServerReturnedInfo = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)

            'Fetch out the other information returned and the Dataset values from the string returned by the middle tier
            objXmlMsg.FuncGetXMLString(strServerReturnedInfo(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)

            ' Purpose : check if there is any Task to be done based on the Execution of Set Method
            ' Execute respective Task 
            FnExecuteTask()

            'Return the Error Message id returned from the middle tier
            Return strServerReturnedInfo(0)
        Catch ex As Exception
            Throw
        End Try
    End Function
#End Region 'Purpose : This Function Calls Model Manager Set Method which returns XML String and Error Message.Error Message is Returned.

#Region " Print values "
    ''' <summary>
    ''' Print uses the same FnSetToDB call and the same order of steps as the save path.
    ''' </summary>
    Function FnPrintValues()
        'This string array stores the info returned by the Middle Tier
        'The type of the string array is 2. This indicates that the info is returned in two strings
        'One string stores the Error Message which is stored in strServerReturnedInfo(0)
        'The XML string returned, is stored in strServerReturnedInfo(1)
        'So the type of the array is 2.
        Dim strServerReturnedInfo(1) As String 'Array of Dimension 1 being declared to store information returned from Model Manager

        Try
            FnAssignToDataset() ' Assign the UI to the DataSet

            ' The following lines of code will default the current date of the client to the hidden column in ColnEntVar
            'FnChangeColValue changes the value of a particular column(which is passed as an argument to a function) for each row
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)

            'Send the XML string to the FnSetToDB function of the Model Manager, 
            'and the returned XML is stored in the string.
            strServerReturnedInfo = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)

            'Fetch out the other information returned and the Dataset values from the string returned by the middle tier
            objXmlMsg.FuncGetXMLString(strServerReturnedInfo(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)

            'Return the Error Message id returned from the middle tier
            'Purpose : check if there is any Task to be done based on the Execution of Set Method Execute respective Task 
            FnExecuteTask()

            Return strServerReturnedInfo(0)

        Catch ex As Exception
            Throw
        End Try
    End Function
#End Region 'Purpose : This Function is used for Print Button Function,Calls Set Function of Model Manager.Returns Error Message.

#Region "Event Function"
    ''' <summary>
    ''' Same sequence as the save path, but it calls FnCallFrmUIEvent and passes the control name
    ''' and event name. The middle tier can then return tasks specific to that event.
    ''' </summary>
    Function FnUIEventRtnFuncs(ByVal CtlName As String, ByVal EventName As String) As String
        'This string array stores the info returned by the Middle Tier
        'The type of the string array is 2. This indicates that the info is returned in two strings
        'One string stores the Error Message which is stored in strServerReturnedInfo(0)
        'The XML string returned, is stored in strServerReturnedInfo(1)
        'So the type of the array is 2.
        Dim strServerReturnedInfo(1) As String 'Array of Dimension 1 being declared to store information returned from Model Manager

        Try
            FnAssignToDataset()

            ' The following lines of code will default the current date of the client to the hidden column in ColnEntVar
            'FnChangeColValue changes the value of a particular column(which is passed as an argument to a function) for each row
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)


            'Send the XML string, the control name and the event name to the FnCallFrmUIEvent function, 
            'and the returned XML is stored in the string.
            strServerReturnedInfo = objOMan.FnCallFrmUIEvent(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), CtlName, EventName, blnAllowOverride)

            'Fetch out the other information returned and the Dataset values from the string returned by the middle tier
            objXmlMsg.FuncGetXMLString(strServerReturnedInfo(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)

            ' Purpose : check if there is any Task to be done based on the Execution of Set Method
            ' Execute respective Task 
            FnExecuteTask()

            'Return the Error Message id returned from the middle tier
            Return strServerReturnedInfo(0)

        Catch ex As Exception
            Throw
        End Try
    End Function
#End Region

#Region "Page related functions"

    ''' <summary>
    ''' Initialisation uses the same sequence through FnInitPage, so any tasks the page needs on
    ''' first load come back through evTaskName.
    ''' </summary>
    Function FnPageInitFuncs() As String

        'Purpose : This function sets the DataEntry values from the UI
        'and calls FnInitPage of Model Manager which returns XML string and error message. 
        'This string array stores the info returned by the Middle Tier
        'The type of the string array is 2. This indicates that the info is returned in two strings
        'One string stores the Error Message which is stored in strServerReturnedInfo(0)
        'The XML string returned, is stored in strServerReturnedInfo(1)
        'So the type of the array is 2.

        Dim strServerReturnedInfo(1) As String 'Array of Dimension 1 being declared to store information returned from Model Manager

        Try
            FnAssignToDataset() 'Assign the UI Fields in the Dataset to the respective columns.

            'FnChangeColValue changes the value of a particular column(which is passed as an argument to a function) for each row
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)

            'Send the XML string to the FnInitPage function, 
            'and the returned XML is stored in the string.

            strServerReturnedInfo = objOMan.FnInitPage(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)

            'Fetch out the other information returned and the Dataset values from the string returned by the middle tier
            objXmlMsg.FuncGetXMLString(strServerReturnedInfo(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)

            ' Purpose : check if there is any Task to be done based on the Execution of Set Method
            ' Execute respective Task 
            FnExecuteTask()

            'Return the Error Message id returned from the middle tier
            Return strServerReturnedInfo(0)

        Catch ex As Exception
            Throw
        End Try
    End Function
#End Region

#Region "Split task group"
    ''' <summary>
    ''' Splits a pipe-separated task list. With a function name it builds one client call per task,
    ''' so "A|B" with FnName "F" gives "F('A');F('B');". With an empty function name it hands each
    ''' task to the server handler instead and returns nothing useful. Task names are placed inside
    ''' single quotes as they stand, so they must not contain a quote or a pipe.
    ''' </summary>
    Private Function FnSplitTaskGrp(ByVal Value As String, ByVal FnName As String) As String
        Dim strInvokeClient As String
        Try
            Dim sPlitPipe() As String
            Dim intCount As Integer
            sPlitPipe = Split(Value, "|")
            For intCount = 0 To sPlitPipe.Length - 1
                If FnName <> "" Then
                    strInvokeClient = strInvokeClient & FnName & "('" & sPlitPipe(intCount) & "');"
                Else
                    FnExeCuteServerTasks(sPlitPipe(intCount))
                End If
            Next
            Return strInvokeClient
        Catch ex As Exception
            Throw
        End Try
    End Function
#End Region ' Purpose : Split the Value Pairs based on the | (Pipe) and store in the array Creates a string with function call (in a loop) Return the strInvokeClient

#Region "Execute Task"
    ''' <summary>
    ''' Runs the tasks named in the evTaskName column that the middle tier sent back. It must
    ''' therefore be called only after FuncGetXMLString has refreshed the data. If evTaskName is
    ''' empty, nothing is registered or run.
    ''' </summary>
    Function FnExecuteTask(Optional ByVal IsFromPB As Boolean = False) As String
        Try
            ' The task list is held in ViewState, so it survives the next postback of the page.
            ViewState("ScrTaskName") = FnRtnColValue("evTaskName")
            If ViewState("ScrTaskName") <> "" Then
                Dim StrScriptBlockFilter As String
                ' Purpose : Execute the Client Based Tasks
                StrScriptBlockFilter = "<SCRIPT language='javascript'>" & FnSplitTaskGrp(ViewState("ScrTaskName"), "FnExecuteTasks") & "</SCRIPT>"

                ' ASP.NET ignores a second startup script registered under the same key in one
                ' request. Using a separate key for the IsFromPB call lets both script blocks be
                ' emitted.
                If IsFromPB = False Then
                    RegisterStartupScript("ExecuteTask", StrScriptBlockFilter)
                Else
                    RegisterStartupScript("DefaultExecuteTask", StrScriptBlockFilter)
                End If

                ' The same list is walked a second time for the server side. The client script has
                ' only been registered at this point, not run, so the server tasks finish before
                ' the browser executes anything.
                FnSplitTaskGrp(ViewState("ScrTaskName"), "") ' Purpose : Execute the Server Based Tasks
                ' Entity values are stored again after the server tasks, so any change those tasks
                ' made is kept.
                AsgnEntColintoStorage()
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function
#End Region

#Region " Page Caption "
    ''' <summary>
    ''' Each Table element pairs a control name with its caption. The first element has both values
    ''' empty. PGCaption supplies the page title.
    ''' </summary>
    Function FnXMLforCaption() As String
        Try
            Return "<DETAIL>" + _
  "  <Table>" + _
    "    <PageCtlName />" + _
    "    <PageCtlCaption />" + _
  "  </Table>" + _
  "  <Table>" + _
    "    <PageCtlName>AcctID</PageCtlName>" + _
    "    <PageCtlCaption>Account ID</PageCtlCaption>" + _
  "  </Table>" + _
  "  <Table>" + _
    "    <PageCtlName>AllowSingleTime</PageCtlName>" + _
    "    <PageCtlCaption>Allow Single Time</PageCtlCaption>" + _
  "  </Table>" + _
  "  <Table>" + _
    "    <PageCtlName>AmtCalcSPName</PageCtlName>" + _
    "    <PageCtlCaption>Amt Calc SP Name</PageCtlCaption>" + _
  "  </Table>" + _
  "  <Table>" + _
    "    <PageCtlName>AppAcctSPName</PageCtlName>" + _
    "    <PageCtlCaption>App Acct SP Name</PageCtlCaption>" + _
  "  </Table>" + _
  "  <Table>" + _
    "    <PageCtlName>ChargeId</PageCtlName>" + _
    "    <PageCtlCaption>Charge ID</PageCtlCaption>" + _
  "  </Table>" + _
  "  <Table>" + _
    "    <PageCtlName>ChrgBOID</PageCtlName>" + _
    "    <PageCtlCaption>Charge BO ID</PageCtlCaption>" + _
  "  </Table>" + _
  "  <Table>" + _
    "    <PageCtlName>ChrgDetls</PageCtlName>" + _
    "    <PageCtlCaption>Charge Details</PageCtlCaption>" + _
  "  </Table>" + _
  "  <Table>" + _
    "    <PageCtlName>DaysCalcSPName</PageCtlName>" + _
    "    <PageCtlCaption>Days Calc SP Name</PageCtlCaption>" + _
  "  </Table>" + _
  "  <Table>" + _
    "    <PageCtlName>IsAdjChrg</PageCtlName>" + _
    "    <PageCtlCaption>Is Adjust Charge</PageCtlCaption>" + _
  "  </Table>" + _
  "  <Table>" + _
    "    <PageCtlName>MnsCalcSPName</PageCtlName>" + _
    "    <PageCtlCaption>Mns Calc SP Name</PageCtlCaption>" + _
  "  </Table>" + _
  "  <Table>" + _
    "    <PageCtlName>OprBrID</PageCtlName>" + _
    "    <PageCtlCaption>OprBrID</PageCtlCaption>" + _
  "  </Table>" + _
  "  <Table>" + _
    "    <PageCtlName>PGCaption</PageCtlName>" + _
    "    <PageCtlCaption>Charge BO Link</PageCtlCaption>" + _
  "  </Table>" + _
  "  <Table>" + _
    "    <PageCtlName>PrdChrgID</PageCtlName>" + _
    "    <PageCtlCaption>Product Charge ID</PageCtlCaption>" + _
  "  </Table>" + _
  "  <Table>" + _
    "    <PageCtlName>PrdID</PageCtlName>" + _
    "    <PageCtlCaption>Product ID</PageCtlCaption>" + _
  "  </Table>" + _
  "  <Table>" + _
    "    <PageCtlName>SetlmntId</PageCtlName>" + _
    "    <PageCtlCaption>SetlmntId</PageCtlCaption>" + _
  "  </Table>" + _
  "  <Table>" + _
    "    <PageCtlName>UIMapID</PageCtlName>" + _
    "    <PageCtlCaption>UIMapID</PageCtlCaption>" + _
  "  </Table>" + _
  "  <Table>" + _
    "    <PageCtlName>YrsCalcSPName</PageCtlName>" + _
    "    <PageCtlCaption>Yrs Calc SP Name</PageCtlCaption>" + _
  "  </Table>" + _
  "</DETAIL>"

        Catch ex As Exception
            Throw
        End Try
    End Function
#End Region 'Purpose : Returns the Page Caption.

#Region "Execute Server Task"
    Private Function FnExeCuteServerTasks(ByVal TaskName As String)

    End Function
#End Region

End Class
End Namespace
