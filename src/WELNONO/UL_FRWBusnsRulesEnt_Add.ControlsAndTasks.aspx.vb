' Code-behind for a business-rule entry page. It switches key and non-key controls on or off,
' resets the shared dataset dsFlds to one blank row per table, and sends dsFlds to objOMan for
' save, print, UI-event and page-init calls. Each of those calls serializes dsFlds to XML, sends
' it out, and reloads dsFlds from the XML that comes back. FnExecuteTask then reads evTaskName
' from the refreshed dataset, emits client-side calls for each task and runs the server-side task
' handler. The task list is kept in ViewState("ScrTaskName") between those two steps.
Imports System.Collections.ObjectModel
Imports System.Data.SqlClient
Imports System.Collections.Generic
Imports System.Data
Imports System.Web.HttpServerUtility
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls.WebControl
Imports WELNONOFRW.ULAUTHOR
Imports WELNONOFRW.FRW


Namespace WELNONO
Partial Public Class UL_FRWBusnsRulesEnt_Add
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Toggles TXTBRuleId, the only key control on this page. No return value is assigned, so the
    ''' function returns Nothing.
    ''' </summary>
    Public Function FnEnableKeyCtls(ByVal Enabled As Boolean)
        Try
            TXTBRuleId.Enabled = Enabled

        Catch ex As Exception
            ' Rethrowing keeps the original stack trace; the Try/Catch here and in the other
            ' methods adds no handling of its own.
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Has no controls to toggle. FnShowNonKeyFlds still calls it alongside the other parent-form
    ''' toggles.
    ''' </summary>
    Public Function FnEnableParentFrmSubKeyCtls(ByVal Enabled As Boolean)
        Try

        Catch ex As Exception
            Throw
        End Try
    End Function
	''' <summary>
	''' The finder TTFTXTBRuleId is an HTML control. It is switched through Disabled, and its CSS
	''' class is changed so its look matches its state.
	''' </summary>
	Public Function FnEnableSubKeyCtls(ByVal Enabled As Boolean)
        Try
            TTFTXTBRuleId.Disabled = Not Enabled
            ' Clears the previous class so that exactly one of find or finddisabled is left after
            ' the branch below.
            TTFTXTBRuleId.Attributes.Remove("Class")
            If Enabled Then
                TTFTXTBRuleId.Attributes.Add("Class", "find")

            Else
                TTFTXTBRuleId.Attributes.Add("Class", "finddisabled")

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
    ''' The success and failure message finders are always switched together, and each gets the same
    ''' class as the other.
    ''' </summary>
    Public Function FnEnableSubCtls(ByVal Enabled As Boolean)
        Try
            TTFTXTSuccessMsgId.Disabled = Not Enabled
            TTFTXTFailureMsgId.Disabled = Not Enabled
            TTFTXTSuccessMsgId.Attributes.Remove("Class")
            TTFTXTFailureMsgId.Attributes.Remove("Class")
            If Enabled Then
                TTFTXTSuccessMsgId.Attributes.Add("Class", "find")
                TTFTXTFailureMsgId.Attributes.Add("Class", "find")
            Else
                TTFTXTSuccessMsgId.Attributes.Add("Class", "finddisabled")
                TTFTXTFailureMsgId.Attributes.Add("Class", "finddisabled")
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Works only when SetXml is True: it copies row 0, column CtlName of table TableName into
    ''' Hdnxml. For example, ("X", "TBLCONTROL", True) copies TBLCONTROL row 0 column X. With False
    ''' it does nothing, and with an empty table the Rows(0) access throws.
    ''' </summary>
    Public Function FnGetOrSetAddDet(ByVal CtlName As String, ByVal TableName As String, ByVal SetXml As Boolean)
        Try
            If SetXml Then
                Hdnxml.Value = dsFlds.Tables(TableName).Rows(0)(CtlName)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Makes sure each of the five tables has at least one row, then blanks row 0. Text columns are
    ''' set to "" and counter columns to 0. Only row 0 is reset; any later rows stay as they were.
    ''' </summary>
    Public Function FnClearDataset()
        Try
            ' Adding a row when the table is empty guarantees that the Rows(0) access below
            ' exists.
            If dsFlds.Tables("FRW_tBusnsRulesEnt").Rows.Count <= 0 Then
                Dim drFRW_tBusnsRulesEnt As DataRow
                drFRW_tBusnsRulesEnt = dsFlds.Tables("FRW_tBusnsRulesEnt").NewRow
                dsFlds.Tables("FRW_tBusnsRulesEnt").Rows.Add(drFRW_tBusnsRulesEnt)
            End If
            With dsFlds.Tables("FRW_tBusnsRulesEnt").Rows(0)
                .Item("DBRuleId") = ""
                .Item("BRuleId") = ""
                .Item("Description") = ""
                .Item("DSuccessMsgId") = ""
                .Item("SuccessMsgId") = ""
                .Item("SuccessMsgFlds") = ""
                .Item("DFailureMsgId") = ""
                .Item("FailureMsgId") = ""
                .Item("FailureMsgFlds") = ""
            End With
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                Dim drTBLCONTROL As DataRow
                drTBLCONTROL = dsFlds.Tables("TBLCONTROL").NewRow
                dsFlds.Tables("TBLCONTROL").Rows.Add(drTBLCONTROL)
            End If
            With dsFlds.Tables("TBLCONTROL").Rows(0)
                .Item("OprBrID") = ""
                .Item("GRDSubRules_GrdXml") = ""
                .Item("GRDSubRules_TotXml") = ""
                .Item("GRDSubRules_DelRows") = ""
                ' The grid record count is numeric, so it is reset to 0 rather than to "".
                .Item("GRDSubRules_GridRecCnt") = 0
            End With
            If dsFlds.Tables("FRW_tBusnsSubRules").Rows.Count <= 0 Then
                Dim drFRW_tBusnsSubRules As DataRow
                drFRW_tBusnsSubRules = dsFlds.Tables("FRW_tBusnsSubRules").NewRow
                dsFlds.Tables("FRW_tBusnsSubRules").Rows.Add(drFRW_tBusnsSubRules)
            End If
            With dsFlds.Tables("FRW_tBusnsSubRules").Rows(0)
                .Item("DSubRuleId") = ""
                .Item("SubRuleId") = ""
                .Item("SPName") = ""
                .Item("oprtr") = ""
                .Item("LoprtndType") = ""
                .Item("LoprtndFldName") = ""
                .Item("LoprtndPath") = ""
                .Item("RoprtndType") = ""
                .Item("RoprtndFldName") = ""
                .Item("RoprtndPath") = ""
                .Item("SeqOrder") = 0
                .Item("DataType") = ""
                .Item("LKeyField") = ""
                .Item("LKeyFieldSchema") = ""
                .Item("RKeyField") = ""
                .Item("RKeyFieldSchema") = ""
                .Item("SuccessKeyField") = ""
                .Item("NotOperator") = ""
                .Item("IsPrevWhere") = ""
            End With
            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                Dim drTBLCONTROLDEF As DataRow
                drTBLCONTROLDEF = dsFlds.Tables("TBLCONTROLDEF").NewRow
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(drTBLCONTROLDEF)
            End If
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                .Item("HDU_PK_ID") = ""
                .Item("URL") = ""
                .Item("DynTlBrChange") = ""
                .Item("DisableAll") = ""
            End With
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                Dim drTBLOMTASK As DataRow
                drTBLOMTASK = dsFlds.Tables("TBLOMTASK").NewRow
                dsFlds.Tables("TBLOMTASK").Rows.Add(drTBLOMTASK)
            End If
            ' Runs after the TBLOMTASK row is guaranteed to exist. Clearing that table's values is
            ' left to ProcClearOMTaskDS.
            ProcClearOMTaskDS(dsFlds)

        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' True enables non-key controls and disables key controls; False does the reverse. On a child
    ''' page, all parent-form controls are disabled whatever the flag. Example: True on a non-child
    ''' page disables TXTBRuleId and its finder, enables both message finders, then focuses the
    ''' first non-key control.
    ''' </summary>
    Public Function FnShowNonKeyFlds(ByVal ShwNonKeyflds As Boolean, Optional ByVal IsSetFocus As Boolean = True)
        Try
            'Disabling Control based on IsChildPage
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

            ' Focus goes to whichever group was just enabled, so the cursor never lands on a
            ' disabled control.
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
    ''' Both branches do the same thing. Focus is set only when TXTBRuleId is enabled, so after
    ''' FnShowNonKeyFlds(True) this does nothing.
    ''' </summary>
    Public Function FnFocusToFirstKCtl()
        Try
            If IsChildPage Then
                If TXTBRuleId.Enabled Then
                    SetFocus("TXTBRuleId")
                End If
            Else
                If TXTBRuleId.Enabled Then
                    SetFocus("TXTBRuleId")
                End If
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Save path: FnAssignToDataset runs first, evDateTime is stamped, dsFlds goes to FnSetToDB,
    ''' and the returned XML is loaded back before tasks run.
    ''' </summary>
    Public Function FnExecuteValues()
        Try
            Dim strOutValuesArr() As String

            FnAssignToDataset()
            ' evDateTime is the current date in Global_asax.DateFormat, then two spaces, then
            ' TimeSpan text of the time of day, such as 14:05:09.1234567.
            FnChangeColValues("evDateTime", (Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString), False)
            ' Element 1 of the result array is the XML reloaded into dsFlds, and element 0 becomes
            ' this function's return value.
            strOutValuesArr = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            ' This reload must happen before FnExecuteTask, because that method reads evTaskName
            ' from dsFlds and would otherwise see the value sent out instead of the one returned.
            objXmlMsg.FuncGetXMLString(strOutValuesArr(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnExecuteValues = strOutValuesArr(0)
            FnExecuteTask()
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Follows the same path as FnExecuteValues, including the FnSetToDB call; only the name of the
    ''' returned value differs.
    ''' </summary>
    Public Function FnPrintValues()
        Try
            Dim strOutValuesArr() As String

            FnAssignToDataset()
            FnChangeColValues("evDateTime", (Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString), False)
            strOutValuesArr = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strOutValuesArr(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnPrintValues = strOutValuesArr(0)
            FnExecuteTask()
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Same round trip as the save path, but through FnCallFrmUIEvent, which also receives the
    ''' control and event names so the event can be identified.
    ''' </summary>
    Public Function FnUIEventRtnFuncs(ByVal CtlName As String, ByVal EventName As String) As String
        Try
            Dim strOutValuesArr() As String

            FnAssignToDataset()
            FnChangeColValues("evDateTime", (Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString), False)
            strOutValuesArr = objOMan.FnCallFrmUIEvent(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), CtlName, EventName, blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strOutValuesArr(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnUIEventRtnFuncs = strOutValuesArr(0)
            FnExecuteTask()
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Does not call FnAssignToDataset, so dsFlds is sent exactly as it stands before any user
    ''' input is collected.
    ''' </summary>
    Public Function FnPageInitFuncs() As String
        Try
            Dim strOutValuesArr() As String

            FnChangeColValues("evDateTime", (Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString), False)
            strOutValuesArr = objOMan.FnInitPage(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strOutValuesArr(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnPageInitFuncs = strOutValuesArr(0)
            FnExecuteTask()
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Splits Value on "|". When FnName is given, it builds one client-side call per item: "A|B"
    ''' with FnExecuteTasks yields FnExecuteTasks('A');FnExecuteTasks('B');. When FnName is empty,
    ''' it passes each item to FnExeCuteServerTasks and returns Nothing.
    ''' </summary>
    Private Function FnSplitTaskGrp(ByVal Value As String, ByVal FnName As String) As String
        Try
            Dim arStr() As String
            Dim intCol As Integer
            arStr = Split(Value, "|")
            Dim intCnt As Integer = arStr.Length - 1
            For intCol = 0 To intCnt
                If Not FnName = "" Then
                    FnSplitTaskGrp = FnSplitTaskGrp & FnName & "('" & arStr(intCol) & "');"
                Else
                    FnExeCuteServerTasks(arStr(intCol))
                End If
            Next

        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Stores evTaskName in ViewState, emits the client calls for every task, then runs the same
    ''' tasks on the server. AsgnEntColintoStorage is called only when there is at least one task.
    ''' </summary>
    Public Function FnExecuteTask(Optional ByVal IsFromPB As Boolean = False) As String
        Try
            ViewState("ScrTaskName") = FnRtnColValue("evTaskName")
            ' VB string comparison treats Nothing as "", so a missing or empty evTaskName skips
            ' all script and task work.
            If ViewState("ScrTaskName") <> "" Then
                Dim StrScr As String
                StrScr = "<SCRIPT language='javascript'>" & FnSplitTaskGrp(ViewState("ScrTaskName"), "FnExecuteTasks") & "</SCRIPT>"
                If Not IsFromPB Then
                    ' RegisterStartupScript keeps only the first script registered under a key in
                    ' a request. The separate key used when IsFromPB is True lets that script be
                    ' emitted alongside one registered under ExecuteTask.
                    RegisterStartupScript("ExecuteTask", StrScr)
                Else
                    RegisterStartupScript("DefaultExecuteTask", StrScr)
                End If
                ' Second pass over the same list with an empty function name, which routes each
                ' task to the server-side handler instead of to script.
                FnSplitTaskGrp(ViewState("ScrTaskName"), "")
                AsgnEntColintoStorage()
            End If

        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Returns fixed XML with one Table element per page control, pairing PageCtlName with the
    ''' caption to show. PGCaption holds the page title.
    ''' </summary>
    Public Function FnXMLforCaption() As String
        Try
            FnXMLforCaption = "<DETAIL>  <Table>    <PageCtlName>BRuleId</PageCtlName>    <PageCtlCaption>BusinessRule ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>DataType</PageCtlName>    <PageCtlCaption>DataType</PageCtlCaption>  </Table>  <Table>    <PageCtlName>Description</PageCtlName>    <PageCtlCaption>Description</PageCtlCaption>  </Table>  <Table>    <PageCtlName>FailureMsgFlds</PageCtlName>    <PageCtlCaption>FailureMsgFlds</PageCtlCaption>  </Table>  <Table>    <PageCtlName>FailureMsgId</PageCtlName>    <PageCtlCaption>FailureMsgId</PageCtlCaption>  </Table>  <Table>    <PageCtlName>GRDSubRules</PageCtlName>    <PageCtlCaption>GRDSubRules</PageCtlCaption>  </Table>  <Table>    <PageCtlName>IsPrevWhere</PageCtlName>    <PageCtlCaption>IsPreviewWhere</PageCtlCaption>  </Table>  <Table>    <PageCtlName>LKeyField</PageCtlName>    <PageCtlCaption>LeftKeyField</PageCtlCaption>  </Table>  <Table>    <PageCtlName>LKeyFieldSchema</PageCtlName>    <PageCtlCaption>LeftKeyFieldSchema</PageCtlCaption>  </Table>  <Table>    <PageCtlName>LoprtndFldName</PageCtlName>    <PageCtlCaption>LeftoprndFldName</PageCtlCaption>  </Table>  <Table>    <PageCtlName>LoprtndPath</PageCtlName>    <PageCtlCaption>LeftoprndPath</PageCtlCaption>  </Table>  <Table>    <PageCtlName>LoprtndType</PageCtlName>    <PageCtlCaption>LeftoprndType</PageCtlCaption>  </Table>  <Table>    <PageCtlName>NotOperator</PageCtlName>    <PageCtlCaption>NotOperator</PageCtlCaption>  </Table>  <Table>    <PageCtlName>OprBrID</PageCtlName>    <PageCtlCaption>OprBrID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>oprtr</PageCtlName>    <PageCtlCaption>Operations</PageCtlCaption>  </Table>  <Table>    <PageCtlName>PGCaption</PageCtlName>    <PageCtlCaption>Business Rules Entity</PageCtlCaption>  </Table>  <Table>    <PageCtlName>RKeyField</PageCtlName>    <PageCtlCaption>RightKeyField</PageCtlCaption>  </Table>  <Table>    <PageCtlName>RKeyFieldSchema</PageCtlName>    <PageCtlCaption>RightKeyFieldSchema</PageCtlCaption>  </Table>  <Table>    <PageCtlName>RoprtndFldName</PageCtlName>    <PageCtlCaption>RightoprndFldName</PageCtlCaption>  </Table>  <Table>    <PageCtlName>RoprtndPath</PageCtlName>    <PageCtlCaption>RightoprndPath</PageCtlCaption>  </Table>  <Table>    <PageCtlName>RoprtndType</PageCtlName>    <PageCtlCaption>RightoprndType</PageCtlCaption>  </Table>  <Table>    <PageCtlName>SeqOrder</PageCtlName>    <PageCtlCaption>SequenceOrder</PageCtlCaption>  </Table>  <Table>    <PageCtlName>SPName</PageCtlName>    <PageCtlCaption>SPName</PageCtlCaption>  </Table>  <Table>    <PageCtlName>SubRuleDetails</PageCtlName>    <PageCtlCaption>SubRuleDetails</PageCtlCaption>  </Table>  <Table>    <PageCtlName>SubRuleId</PageCtlName>    <PageCtlCaption>SubRuleId</PageCtlCaption>  </Table>  <Table>    <PageCtlName>SuccessKeyField</PageCtlName>    <PageCtlCaption>SuccessKeyField</PageCtlCaption>  </Table>  <Table>    <PageCtlName>SuccessMsgFlds</PageCtlName>    <PageCtlCaption>SuccessMsgFlds</PageCtlCaption>  </Table>  <Table>    <PageCtlName>SuccessMsgId</PageCtlName>    <PageCtlCaption>SuccessMsgId</PageCtlCaption>  </Table></DETAIL>"

        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Receives each task name from FnSplitTaskGrp; its body does nothing with it.
    ''' </summary>
    Private Function FnExeCuteServerTasks(ByVal TaskName As String)
    End Function

End Class
End Namespace
