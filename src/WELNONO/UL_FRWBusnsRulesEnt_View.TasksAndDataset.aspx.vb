' The page's partial class clears its dataset to one blank row per table, switches which of its
' controls are enabled between key and non-key fields, and round-trips the dataset through objOMan
' for save, print, UI-event and page-init calls. Each of those four calls stamps evDateTime,
' serializes dsFlds with objXmlMsg, sends the XML, loads reply element 1 back into dsFlds and
' returns reply element 0. Each one then calls FnExecuteTask. FnExecuteTask reads evTaskName and
' registers a startup script that calls FnExecuteTasks once per pipe-separated task. It also
' passes each task to FnExeCuteServerTasks.
#Region "Imports"
Imports TTSelector.FRW.TTSelector
Imports OM_SysAdmin
Imports WELNONOFRW.FRW.TTMenuCalltoPage
Imports TTtext.FRW.TTtext
Imports TTSelector
Imports TTtext
Imports WELNONOFRW.FRW
Imports WELNONOFRW.FRW.TTXMLMessage
Imports System.Web.UI.WebControls
Imports DAL_SysAdmin
Imports DAL_SysAdmin.SAM
#End Region

Namespace WELNONO
Partial Public Class UL_FRWBusnsRulesEnt_View : Inherits System.Web.UI.Page

#Region "Local Variables/Class Objects"
#End Region

#Region " Public Functions "
    'This function is used to set blank values for the page initially
    'Do not send any information to the server from this function because it is a common function for all
    Public Function FnClearDataset()
        ' The bare Throw in the Catch rethrows the original exception with its stack, so a table
        ' or column missing from dsFlds surfaces to the caller unchanged.
        Try
            Dim objRow As DataRow
            ' A row is added only when the table is empty, so repeated calls reuse row 0 instead
            ' of growing the table; only row 0 is blanked, and any further rows keep their values.
            If dsFlds.Tables("FRW_tBusnsRulesEnt").Rows.Count <= 0 Then
                objRow = dsFlds.Tables("FRW_tBusnsRulesEnt").NewRow()
                dsFlds.Tables("FRW_tBusnsRulesEnt").Rows.Add(objRow)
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
                objRow = dsFlds.Tables("TBLCONTROL").NewRow()
                dsFlds.Tables("TBLCONTROL").Rows.Add(objRow)
            End If
            With dsFlds.Tables("TBLCONTROL").Rows(0)
                .Item("OprBrID") = ""
                .Item("GRDSubRules_GrdXml") = ""
                .Item("GRDSubRules_TotXml") = ""
                .Item("GRDSubRules_DelRows") = ""
                ' GridRecCnt is the one TBLCONTROL field reset to the number 0 instead of an empty
                ' string.
                .Item("GRDSubRules_GridRecCnt") = 0
            End With
            If dsFlds.Tables("FRW_tBusnsSubRules").Rows.Count <= 0 Then
                objRow = dsFlds.Tables("FRW_tBusnsSubRules").NewRow()
                dsFlds.Tables("FRW_tBusnsSubRules").Rows.Add(objRow)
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
                .Item("SeqOrder") = ""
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
                objRow = dsFlds.Tables("TBLCONTROLDEF").NewRow()
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(objRow)
            End If
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                .Item("HDU_PK_ID") = ""
                .Item("URL") = ""
                .Item("DynTlBrChange") = ""
                .Item("DisableAll") = ""
            End With
            ' TBLOMTASK gets its row here, but its columns are reset by ProcClearOMTaskDS, which
            ' receives the whole dataset.
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                objRow = dsFlds.Tables("TBLOMTASK").NewRow()
                dsFlds.Tables("TBLOMTASK").Rows.Add(objRow)
            End If
            ProcClearOMTaskDS(dsFlds)
        Catch
            Throw
        End Try
    End Function
    'This function is to hide/show the non identifier columns
    Public Function FnShowNonKeyFlds(ByVal ShwNonKeyflds As Boolean, Optional ByVal IsSetFocus As Boolean = True)
        Try
            'Control Enable Disable Logic 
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
            ' The page's own controls get the same key/non-key split on both kinds of page.
            FnEnableCtls(ShwNonKeyflds)
            FnEnableSubCtls(ShwNonKeyflds)
            FnEnableKeyCtls(Not ShwNonKeyflds)
            FnEnableSubKeyCtls(Not ShwNonKeyflds)

            ' When focus is requested, True sends it to the first non-key control and False to the
            ' first key control; passing IsSetFocus as False leaves focus where it is.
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
    'This function is set focus to the first identifier column control in a page
    Public Function FnFocusToFirstKCtl()
        Try
            ' Both branches run the same check, so focus moves to TXTBRuleId only while it is
            ' enabled; a call made while key controls are disabled does nothing.
            If IsChildPage Then
                If TXTBRuleId.Enabled = True Then
                    SetFocus("TXTBRuleId")
                End If
            Else
                If TXTBRuleId.Enabled = True Then
                    SetFocus("TXTBRuleId")
                End If
            End If
        Catch
            Throw
        End Try
    End Function
    'This function will do the save operation on the page
    Public Function FnExecuteValues()
        Try
            ' FnAssignToDataset runs before serialization, so whatever it writes into dsFlds is
            ' included in the XML sent by FnSetToDB.
            FnAssignToDataset()
            ' The timestamp is the date in Global_asax.DateFormat, two spaces, then the time of
            ' day with fractional seconds, e.g. the date followed by "  14:05:09.1234567".
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            ' The reply must have at least two elements: element 1 is XML loaded back into dsFlds
            ' and element 0 is the return value; a shorter reply raises an index error on the next
            ' line.
            Dim arrResult() As String = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(arrResult(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnExecuteValues = arrResult(0)
            ' FnExecuteTask runs after the reply is loaded, so the evTaskName it reads is the
            ' value the server call returned.
            FnExecuteTask()
        Catch
            Throw
        End Try
    End Function
    'This function will show the newly created record values in the page after the save operation
    Public Function FnPrintValues()
        Try
            ' The steps are the same as in FnExecuteValues, including the FnSetToDB call; only the
            ' name of the returned value differs.
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim arrResult() As String = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(arrResult(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnPrintValues = arrResult(0)
            FnExecuteTask()
        Catch
            Throw
        End Try
    End Function
    'This function will run the database calls in the form ui event trigger
    Public Function FnUIEventRtnFuncs(ByVal CtlName As String, ByVal EventName As String) As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            'Format of the Returntype array declared for FuncGetxmlString Fn is different from FuncCallUIEvent, so we just converted it using CType
            Dim arrResult() As String = CType(objOMan.FnCallFrmUIEvent(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), CtlName, EventName, blnAllowOverride), String())
            ' The result of FnCallFrmUIEvent is cast to a string array and used with the same
            ' layout as in the save call, with CtlName and EventName passed through to identify
            ' the trigger.
            objXmlMsg.FuncGetXMLString(arrResult(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnUIEventRtnFuncs = arrResult(0)
            FnExecuteTask()
        Catch
            Throw
        End Try
    End Function
    'This function will run the database calls in the page init trigger
    Public Function FnPageInitFuncs() As String
        Try
            ' Unlike the other three calls, page init does not call FnAssignToDataset, so dsFlds
            ' is serialized as it stands.
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim arrResult() As String = objOMan.FnInitPage(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(arrResult(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnPageInitFuncs = arrResult(0)
            FnExecuteTask()
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' The function has two modes. With FnName it builds a chain of JavaScript calls, so "A|B" with
    ''' "FnExecuteTasks" gives "FnExecuteTasks('A');FnExecuteTasks('B');". With an empty FnName it
    ''' passes each task to FnExeCuteServerTasks and returns Nothing.
    ''' </summary>
    Private Function FnSplitTaskGrp(ByVal Value As String, ByVal FnName As String) As String
        Try
            'Split function will split the string and split value will put into a string array
            Dim arrTaskName() As String = Split(Value, "|")
            Dim MaxCnt As Integer = arrTaskName.Length - 1
            For i As Integer = 0 To MaxCnt
                If FnName <> "" Then
                    ' The function's own name serves as the accumulator; it starts as Nothing,
                    ' which concatenates as an empty string.
                    FnSplitTaskGrp = FnSplitTaskGrp & FnName & "('" & arrTaskName(i) & "');"
                Else
                    FnExeCuteServerTasks(arrTaskName(i))
                End If
            Next
        Catch
            Throw
        End Try
    End Function

    Public Function FnExecuteTask(Optional ByVal IsFromPB As Boolean = False) As String
        Try
            ' The task name is kept in ViewState so it persists across postbacks; a Nothing value
            ' compares equal to "" in VB, so no script is registered.
            ViewState.Item("ScrTaskName") = FnRtnColValue("evTaskName")
            If ViewState.Item("ScrTaskName") <> "" Then
                Dim StrClientCallBackFnName As String = "<SCRIPT language='javascript'>" & FnSplitTaskGrp(ViewState.Item("ScrTaskName"), "FnExecuteTasks") & "</SCRIPT>"
                If Not IsFromPB Then
                    ' RegisterStartupScript ignores a second script with the same key in one
                    ' request, so IsFromPB picks a separate key to let both calls in one request
                    ' register a script.
                    RegisterStartupScript("ExecuteTask", StrClientCallBackFnName)
                Else
                    RegisterStartupScript("DefaultExecuteTask", StrClientCallBackFnName)
                End If

                ' The same task list then goes to the server-side handler, one call per task,
                ' before AsgnEntColintoStorage runs.
                FnSplitTaskGrp(ViewState.Item("ScrTaskName"), "")
                AsgnEntColintoStorage()
            End If
        Catch
            Throw
        End Try
    End Function
    Public Function FnXMLforCaption() As String
        Try
            ' This is a fixed XML table mapping each control name to its caption; every caption
            ' equals its control name except PGCaption, whose caption is "Business Rules Entity".
            FnXMLforCaption = "<DETAIL>  <Table>    <PageCtlName>BRuleId</PageCtlName>    <PageCtlCaption>BRuleId</PageCtlCaption>  </Table>  <Table>    <PageCtlName>DataType</PageCtlName>    <PageCtlCaption>DataType</PageCtlCaption>  </Table>  <Table>    <PageCtlName>Description</PageCtlName>    <PageCtlCaption>Description</PageCtlCaption>  </Table>  <Table>    <PageCtlName>FailureMsgFlds</PageCtlName>    <PageCtlCaption>FailureMsgFlds</PageCtlCaption>  </Table>  <Table>    <PageCtlName>FailureMsgId</PageCtlName>    <PageCtlCaption>FailureMsgId</PageCtlCaption>  </Table>  <Table>    <PageCtlName>GRDSubRules</PageCtlName>    <PageCtlCaption>GRDSubRules</PageCtlCaption>  </Table>  <Table>    <PageCtlName>IsPrevWhere</PageCtlName>    <PageCtlCaption>IsPrevWhere</PageCtlCaption>  </Table>  <Table>    <PageCtlName>LKeyField</PageCtlName>    <PageCtlCaption>LKeyField</PageCtlCaption>  </Table>  <Table>    <PageCtlName>LKeyFieldSchema</PageCtlName>    <PageCtlCaption>LKeyFieldSchema</PageCtlCaption>  </Table>  <Table>    <PageCtlName>LoprtndFldName</PageCtlName>    <PageCtlCaption>LoprtndFldName</PageCtlCaption>  </Table>  <Table>    <PageCtlName>LoprtndPath</PageCtlName>    <PageCtlCaption>LoprtndPath</PageCtlCaption>  </Table>  <Table>    <PageCtlName>LoprtndType</PageCtlName>    <PageCtlCaption>LoprtndType</PageCtlCaption>  </Table>  <Table>    <PageCtlName>NotOperator</PageCtlName>    <PageCtlCaption>NotOperator</PageCtlCaption>  </Table>  <Table>    <PageCtlName>OprBrID</PageCtlName>    <PageCtlCaption>OprBrID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>oprtr</PageCtlName>    <PageCtlCaption>oprtr</PageCtlCaption>  </Table>  <Table>    <PageCtlName>PGCaption</PageCtlName>    <PageCtlCaption>Business Rules Entity</PageCtlCaption>  </Table>  <Table>    <PageCtlName>RKeyField</PageCtlName>    <PageCtlCaption>RKeyField</PageCtlCaption>  </Table>  <Table>    <PageCtlName>RKeyFieldSchema</PageCtlName>    <PageCtlCaption>RKeyFieldSchema</PageCtlCaption>  </Table>  <Table>    <PageCtlName>RoprtndFldName</PageCtlName>    <PageCtlCaption>RoprtndFldName</PageCtlCaption>  </Table>  <Table>    <PageCtlName>RoprtndPath</PageCtlName>    <PageCtlCaption>RoprtndPath</PageCtlCaption>  </Table>  <Table>    <PageCtlName>RoprtndType</PageCtlName>    <PageCtlCaption>RoprtndType</PageCtlCaption>  </Table>  <Table>    <PageCtlName>SeqOrder</PageCtlName>    <PageCtlCaption>SeqOrder</PageCtlCaption>  </Table>  <Table>    <PageCtlName>SPName</PageCtlName>    <PageCtlCaption>SPName</PageCtlCaption>  </Table>  <Table>    <PageCtlName>SubRuleDetails</PageCtlName>    <PageCtlCaption>SubRuleDetails</PageCtlCaption>  </Table>  <Table>    <PageCtlName>SubRuleId</PageCtlName>    <PageCtlCaption>SubRuleId</PageCtlCaption>  </Table>  <Table>    <PageCtlName>SuccessKeyField</PageCtlName>    <PageCtlCaption>SuccessKeyField</PageCtlCaption>  </Table>  <Table>    <PageCtlName>SuccessMsgFlds</PageCtlName>    <PageCtlCaption>SuccessMsgFlds</PageCtlCaption>  </Table>  <Table>    <PageCtlName>SuccessMsgId</PageCtlName>    <PageCtlCaption>SuccessMsgId</PageCtlCaption>  </Table></DETAIL>"
        Catch
            Throw
        End Try
    End Function
#End Region

    ''' <summary>
    ''' With an empty body, every call returns Nothing and the per-task loop in FnSplitTaskGrp has
    ''' no effect.
    ''' </summary>
    Private Function FnExeCuteServerTasks(ByVal TaskName As String)
    End Function

End Class
End Namespace
