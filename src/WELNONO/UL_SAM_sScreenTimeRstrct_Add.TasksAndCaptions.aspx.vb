' Sends the page's field state to a server-side object and reads the results back, both on page
' initialisation and on each UI event. Each entry point stamps evDateTime, serialises ColnEntVar
' and dsFlds to XML, passes it to objOMan, and reloads the returned XML into those same members.
' It then returns the first returned string and runs the task step. The task step reads
' evTaskName, which may hold several task names joined by "|". It registers a client script that
' calls FnExecuteTasks once per name, then hands each name to a server-side hook, keeping the
' names in ViewState("ScrTaskName").
Imports WELNONOFRW.FRW
Imports System.Data
Imports System.Web.UI.WebControls

Namespace WELNONO
Partial Class UL_SAM_sScreenTimeRstrct_Add
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Copies the entered values into the dataset before serialising, so the XML sent reflects the
    ''' user's edits. Element 1 of the returned array is XML that overwrites ColnEntVar and dsFlds,
    ''' and element 0 is the caller's result.
    ''' </summary>
    Public Function FnUIEventRtnFuncs(ByVal CtlName As String, ByVal EventName As String) As String
        Try
            FnAssignToDataset()
            ' The timestamp is the date in Global_asax.DateFormat, then two spaces, then the time
            ' of day.
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)

            Dim StrRtnPgFuncs() As String
            StrRtnPgFuncs = objOMan.FnCallFrmUIEvent(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), CtlName, EventName, blnAllowOverride)
            objXmlMsg.FuncGetXMLString(StrRtnPgFuncs(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnUIEventRtnFuncs = StrRtnPgFuncs(0)
            ' Runs after the reload, so it sees any evTaskName value set by the call.
            FnExecuteTask()
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Follows the same round trip as FnUIEventRtnFuncs, through FnInitPage and without copying
    ''' entered values into the dataset first.
    ''' </summary>
    Public Function FnPageInitFuncs() As String
        Try
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)

            Dim StrRtnPgFuncs() As String
            StrRtnPgFuncs = objOMan.FnInitPage(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(StrRtnPgFuncs(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnPageInitFuncs = StrRtnPgFuncs(0)
            FnExecuteTask()
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' With a non-empty FnName this builds one call per piece; for example "A|B" with
    ''' "FnExecuteTasks" yields "FnExecuteTasks('A');FnExecuteTasks('B');". With an empty FnName it
    ''' dispatches each piece server side and returns Nothing.
    ''' </summary>
    Private Function FnSplitTaskGrp(ByVal Value As String, ByVal FnName As String) As String
        Try
            Dim i As Integer
            Dim j As Integer
            Dim ArrValues() As String
            ArrValues = Split(Value, "|")
            j = ArrValues.Length - 1
            For i = 0 To j
                If FnName <> "" Then
                    ' The first pass appends to Nothing, which & treats as an empty string.
                    FnSplitTaskGrp = FnSplitTaskGrp & FnName & "('" & ArrValues(i) & "');"
                Else
                    FnExeCuteServerTasks(ArrValues(i))
                End If
            Next
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' IsFromPB only chooses the startup-script key. RegisterStartupScript keeps just the first
    ''' script per key, so the two keys let both variants be registered in one request.
    ''' </summary>
    Public Function FnExecuteTask(Optional ByVal IsFromPB As Boolean = False) As String
        Try
            ViewState("ScrTaskName") = FnRtnColValue("evTaskName")
            ' An empty task name skips the script, the server dispatch and the storage step.
            If ViewState("ScrTaskName") <> "" Then
                Dim StrTaskFuncs As String
                StrTaskFuncs = "<SCRIPT language='javascript'>" & FnSplitTaskGrp(ViewState("ScrTaskName"), "FnExecuteTasks") & "</SCRIPT>"
                If IsFromPB = False Then
                    RegisterStartupScript("ExecuteTask", StrTaskFuncs)
                Else
                    RegisterStartupScript("DefaultExecuteTask", StrTaskFuncs)
                End If
                ' The second pass with an empty function name runs each task server side, after
                ' the client script has been queued.
                FnSplitTaskGrp(ViewState("ScrTaskName"), "")
                ' Storage happens only after the tasks have run, so it saves their effect on the
                ' entity collection.
                AsgnEntColintoStorage()
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Returns a fixed XML list in which each Table pairs a control name with its display caption.
    ''' The PGCaption entry carries the page title.
    ''' </summary>
    Public Function FnXMLforCaption() As String
        Try

            FnXMLforCaption = "<DETAIL>" & _
  "  <Table>" & _
    "    <PageCtlName>Address</PageCtlName>" & _
    "    <PageCtlCaption>Address</PageCtlCaption>" & _
  "  </Table>" & _
  "  <Table>" & _
    "    <PageCtlName>FridayEndTime</PageCtlName>" & _
    "    <PageCtlCaption>Friday End Time</PageCtlCaption>" & _
  "  </Table>" & _
  "  <Table>" & _
    "    <PageCtlName>FridayStartTime</PageCtlName>" & _
    "    <PageCtlCaption>Friday Start Time</PageCtlCaption>" & _
  "  </Table>" & _
  "  <Table>" & _
    "    <PageCtlName>HdnOprBrId</PageCtlName>" & _
    "    <PageCtlCaption>OprBrId</PageCtlCaption>" & _
  "  </Table>" & _
  "  <Table>" & _
    "    <PageCtlName>Menu_Id</PageCtlName>" & _
    "    <PageCtlCaption>Screen Id</PageCtlCaption>" & _
  "  </Table>" & _
  "  <Table>" & _
    "    <PageCtlName>MondayEndTime</PageCtlName>" & _
    "    <PageCtlCaption>Monday End Time</PageCtlCaption>" & _
  "  </Table>" & _
  "  <Table>" & _
    "    <PageCtlName>MondayStartTime</PageCtlName>" & _
    "    <PageCtlCaption>Monday Start Time</PageCtlCaption>" & _
  "  </Table>" & _
  "  <Table>" & _
    "    <PageCtlName>PGCaption</PageCtlName>" & _
    "    <PageCtlCaption>ScreenTimeRestriction</PageCtlCaption>" & _
  "  </Table>" & _
  "  <Table>" & _
    "    <PageCtlName>SaturdayEndTime</PageCtlName>" & _
    "    <PageCtlCaption>Saturday End Time</PageCtlCaption>" & _
  "  </Table>" & _
  "  <Table>" & _
    "    <PageCtlName>SaturdayStartTime</PageCtlName>" & _
    "    <PageCtlCaption>Saturday Start Time</PageCtlCaption>" & _
  "  </Table>" & _
  "  <Table>" & _
    "    <PageCtlName>SundayEndTime</PageCtlName>" & _
    "    <PageCtlCaption>Sunday End Time</PageCtlCaption>" & _
  "  </Table>" & _
  "  <Table>" & _
    "    <PageCtlName>SundayStartTime</PageCtlName>" & _
    "    <PageCtlCaption>Sunday Start Time</PageCtlCaption>" & _
  "  </Table>" & _
  "  <Table>" & _
    "    <PageCtlName>ThursdayEndTime</PageCtlName>" & _
    "    <PageCtlCaption>Thursday End Time</PageCtlCaption>" & _
  "  </Table>" & _
  "  <Table>" & _
    "    <PageCtlName>ThursdayStartTime</PageCtlName>" & _
    "    <PageCtlCaption>Thursday Start Time</PageCtlCaption>" & _
  "  </Table>" & _
  "  <Table>" & _
    "    <PageCtlName>TuesdayEndTime</PageCtlName>" & _
    "    <PageCtlCaption>Tuesday End Time</PageCtlCaption>" & _
  "  </Table>" & _
  "  <Table>" & _
    "    <PageCtlName>TuesdayStartTime</PageCtlName>" & _
    "    <PageCtlCaption>Tuesday Start Time</PageCtlCaption>" & _
  "  </Table>" & _
  "  <Table>" & _
    "    <PageCtlName>WednesdayEndTime</PageCtlName>" & _
    "    <PageCtlCaption>Wednesday End Time</PageCtlCaption>" & _
  "  </Table>" & _
  "  <Table>" & _
    "    <PageCtlName>WednesdayStartTime</PageCtlName>" & _
    "    <PageCtlCaption>Wednesday Start Time</PageCtlCaption>" & _
  "  </Table>" & _
"</DETAIL>"
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Receives one task name per call from the server-side pass of FnSplitTaskGrp.
    ''' </summary>
    Private Function FnExeCuteServerTasks(ByVal TaskName As String)
        Try

        Catch
            Throw
        End Try
    End Function

End Class
End Namespace
