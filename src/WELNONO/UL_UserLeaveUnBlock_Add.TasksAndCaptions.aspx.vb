' Prepares this page when it starts: it stamps the current date and time into the evDateTime
' column. It then sends the page's columns as XML to the object manager and reads the returned XML
' back into the same columns. After that it takes a pipe-separated task list from evTaskName,
' queues one client-side FnExecuteTasks call per task as a startup script, and passes the same
' tasks to the server-side handler. A separate method supplies fixed caption XML for the page
' controls.
Imports System.Xml
Imports WELNONO.SAM.OM
Imports System.Web.UI.WebControls
Imports WELNONOFRW.FRW
Imports System.Web.UI
Imports WELNONO.Utilities
Namespace WELNONO
Partial Public Class UL_UserLeaveUnBlock_Add
    Inherits System.Web.UI.Page

#Region "Variables"
    'Page Level Variables 

#End Region
#Region "Page Initilisation Functions"

    ''' <summary>
    ''' Returns element 0 of the object manager's result. Element 1 is XML that is parsed back into
    ''' ColnEntVar and dsFlds, so the columns hold the manager's values before the tasks are read
    ''' from them.
    ''' </summary>
    Public Function FnPageInitFuncs() As String
        Dim StrRtnMsgs() As String
        Try
            ' The value is the date in Global_asax.DateFormat, then two spaces, then the TimeOfDay
            ' text.
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            'Passing the MessageOut Portion as string from the Interface SetFinalXml function
            StrRtnMsgs = objOMan.FnInitPage(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg))
            'Passing the XMl String to the class module and works on Message 
            objXmlMsg.FuncGetXMLString(StrRtnMsgs(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnPageInitFuncs = StrRtnMsgs(0)

            'this must go to the last of init, because once alerted no other update should happen.
            Call FnExecuteTask()
        Catch
            Throw
        End Try
    End Function
#End Region

    ''' <summary>
    ''' Splits Value on "|". When FnName is given, it builds one JavaScript call per piece: for
    ''' "A|B" and "FnExecuteTasks" it returns "FnExecuteTasks('A');FnExecuteTasks('B');". When
    ''' FnName is empty, it hands each piece to FnExeCuteServerTasks instead and returns Nothing,
    ''' because the script string is never assigned.
    ''' </summary>
    Private Function FnSplitTaskGrp(ByVal Value As String, ByVal FnName As String) As String
        Dim strFinalScript As String
        Try

            Dim iarray() As String = Split(Value, "|")
            Dim intVal As Integer = UBound(iarray)
            Dim i As Integer
            For i = 0 To intVal
                ' FnName is fixed for the whole loop, so one call takes either the client path or
                ' the server path, never both.
                If FnName <> "" Then
                    strFinalScript &= FnName & "('" & iarray(i) & "');"
                Else
                    Call FnExeCuteServerTasks(iarray(i))
                End If

            Next
            Return strFinalScript
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Does nothing unless evTaskName holds text. IsFromPB only chooses the startup-script key, and
    ''' ASP.NET ignores a second registration under a key that is already registered. The function
    ''' itself returns Nothing.
    ''' </summary>
    Public Function FnExecuteTask(Optional ByVal IsFromPB As Boolean = False) As String
        Try
            ViewState("ScrTaskName") = FnRtnColValue("evTaskName")
            If ViewState("ScrTaskName") <> "" Then

                Dim StrScriptToExec As String = "<SCRIPT language='javascript'>" & FnSplitTaskGrp(ViewState("ScrTaskName"), "FnExecuteTasks") & "</SCRIPT>"
                ' Calls made from page init use "ExecuteTask", while calls that pass True use
                ' "DefaultExecuteTask", so the two can each register a script.
                If IsFromPB = False Then
                    RegisterStartupScript("ExecuteTask", StrScriptToExec)
                Else
                    RegisterStartupScript("DefaultExecuteTask", StrScriptToExec)
                End If
                ' The same task list is passed to the server-side handler after the client script
                ' is queued. The entity columns are then written to storage.
                Call FnSplitTaskGrp(ViewState("ScrTaskName"), "")
                AsgnEntColintoStorage()
            End If

        Catch
            Throw
        End Try
    End Function

#Region "Caption XML Function"
    ''' <summary>
    ''' Returning the Page Captions as Strings in Xml Format for the Selected Language.
    ''' </summary>
    ''' <returns>String as Xml.</returns>
    ''' <remarks></remarks>
    Public Function FnXMLforCaption() As String
        ' Every call returns the same fixed text, and each Table pairs a control name with its
        ' caption.
        Try
            'The Captions Should be filled in the Sub Join Format 
            Return "<DETAIL>" & _
  "  <Table>" & _
  "    <PageCtlName>Blocked</PageCtlName>" & _
  "    <PageCtlCaption>Blocked</PageCtlCaption>" & _
  "  </Table>" & _
  "  <Table>" & _
  "    <PageCtlName>BrId</PageCtlName>" & _
  "    <PageCtlCaption>Branch Id</PageCtlCaption>" & _
  "  </Table>" & _
  "  <Table>" & _
  "    <PageCtlName>DefaultRoleId</PageCtlName>" & _
  "    <PageCtlCaption>Default RoleId</PageCtlCaption>" & _
  "  </Table>" & _
  "  <Table>" & _
  "    <PageCtlName>EmpId</PageCtlName>" & _
  "    <PageCtlCaption>EmpId</PageCtlCaption>" & _
  "  </Table>" & _
  "  <Table>" & _
  "    <PageCtlName>KeyFields</PageCtlName>" & _
  "    <PageCtlCaption>KeyFields</PageCtlCaption>" & _
  "  </Table>" & _
  "  <Table>" & _
  "    <PageCtlName>Lang</PageCtlName>" & _
  "    <PageCtlCaption>Language</PageCtlCaption>" & _
  "  </Table>" & _
  "  <Table>" & _
  "    <PageCtlName>PGCaption</PageCtlName>" & _
  "    <PageCtlCaption>User Administration</PageCtlCaption>" & _
  "  </Table>" & _
  "  <Table>" & _
  "    <PageCtlName>UsrID</PageCtlName>" & _
  "    <PageCtlCaption>User Id</PageCtlCaption>" & _
  "  </Table>" & _
  "  <Table>" & _
  "    <PageCtlName>UsrName</PageCtlName>" & _
  "    <PageCtlCaption>User Name</PageCtlCaption>" & _
  "  </Table>" & _
  "  <Table>" & _
  "    <PageCtlName>UsrRoleId</PageCtlName>" & _
  "    <PageCtlCaption>User Role Id</PageCtlCaption>" & _
  "  </Table>" & _
  "<Table>" & _
  "    <PageCtlName>FromDate</PageCtlName>" & _
  "    <PageCtlCaption>From Date</PageCtlCaption>" & _
  "  </Table>" & _
  "<Table>" & _
  "    <PageCtlName>ToDate</PageCtlName>" & _
  "    <PageCtlCaption>To Date</PageCtlCaption>" & _
  " </Table>" & _
  "</DETAIL>"

        Catch
            Throw
        End Try
    End Function
#End Region


    ''' <summary>
    ''' FnSplitTaskGrp calls this once for each task name split from the list.
    ''' </summary>
    Private Function FnExeCuteServerTasks(ByVal TaskName As String) As Object

    End Function
End Class

End Namespace
