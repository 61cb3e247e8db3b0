' Holds the page-start, task-dispatch and caption parts of the UL_UserLeaveBlock_Add page.
' FnPageInitFuncs stamps the current date and time into the column collection, sends the columns
' to objOMan.FnInitPage as XML, then calls FnExecuteTask. FnExecuteTask reads a pipe-separated
' task list from the evTaskName column, keeps it in ViewState, and uses FnSplitTaskGrp twice: once
' to build a client startup script and once to hand each task to the server side. FnXMLforCaption
' returns a fixed XML list that pairs control names with their display captions.
Imports WELNONO
Imports WELNONO.SAM.OM
Imports WELNONOFRW.FRW
Imports TTSelector.TTSelectorClass
Imports System.Data.SqlClient


Namespace WELNONO
Partial Public Class UL_UserLeaveBlock_Add
    Inherits System.Web.UI.Page

#Region "Global Declaration"


#End Region


#Region "Page_Init"
    Public Function FnPageInitFuncs() As String

        Try
            ' The stamp is the date in the application's DateFormat, two spaces, then the time of
            ' day, and it is set before serialising so it travels to FnInitPage with the other
            ' columns.
            FnChangeColValues("evDateTime", Format(Now.Date, Application("DateFormat")) & "  " & Now.TimeOfDay.ToString, False)
            ' Element 1 of the returned array holds XML that is parsed back into ColnEntVar and
            ' dsFlds. Element 0 becomes this function's result.
            Dim outstr() As String = objOMan.FnInitPage(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg))
            Dim temErrStr As Boolean = objXmlMsg.FuncGetXMLString(outstr(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnPageInitFuncs = outstr(0)
            'Global function will be called from here
            FnExecuteTask()

        Catch
            Throw
        End Try
        Return FnPageInitFuncs

    End Function
#End Region
#Region "Function used to Call desire procedure"
    ''' <summary>
    ''' When FnName is non-empty, returns one JavaScript call per piece, so "A|B" with
    ''' "FnExecuteTasks" gives FnExecuteTasks('A');FnExecuteTasks('B');. When FnName is empty,
    ''' nothing is built and each piece goes to FnExeCuteServerTasks.
    ''' </summary>
    Private Function FnSplitTaskGrp(ByVal Value As String, ByVal FnName As String) As String

        Try
            Dim Splitresult As String()
            Splitresult = Split(Value, "|")
            Dim SplitresultLen As Integer = (Splitresult.Length - 1)
            Dim i As Integer
            For i = 0 To SplitresultLen
                If FnName <> "" Then
                    ' The result starts as Nothing, which string concatenation treats as empty, so
                    ' the first piece needs no starting value.
                    FnSplitTaskGrp = FnSplitTaskGrp & FnName & "('" & Splitresult(i) & "');"

                Else
                    FnExeCuteServerTasks(Splitresult(i))
                End If

            Next

        Catch
            Throw

        End Try
    End Function


#End Region

    ''' <summary>
    ''' IsFromPB only picks the startup-script key. Separate keys keep one registration from being
    ''' dropped as a duplicate of the other in the same request.
    ''' </summary>
    Public Function FnExecuteTask(Optional ByVal IsFromPB As Boolean = False) As String
        Try


            ViewState("ScrTaskName") = FnRtnColValue("evTaskName")
            Dim strFinalScript As String

            ' An empty task list skips the script, the server pass and AsgnEntColintoStorage.
            If ViewState("ScrTaskName") <> "" Then
                strFinalScript = "<SCRIPT language='javascript'>" & FnSplitTaskGrp(ViewState("ScrTaskName"), "FnExecuteTasks") & "</SCRIPT>"
                If IsFromPB = False Then
                    RegisterStartupScript("ExecuteTask", strFinalScript)
                Else
                    RegisterStartupScript("DefaultExecuteTask", strFinalScript)
                End If


                ' This is a second pass over the same list with an empty function name, so each
                ' task is dispatched on the server after the client script is registered.
                FnSplitTaskGrp(ViewState("ScrTaskName"), "")
                AsgnEntColintoStorage()
            End If

        Catch
            Throw
        End Try
    End Function
    Public Function FnXMLforCaption() As String
        Try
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
                 " </Table></DETAIL>"

        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Receives one task name at a time from the server branch of FnSplitTaskGrp.
    ''' </summary>
    Private Function FnExeCuteServerTasks(ByVal TaskName As String)

        'Server side function will be called from client side function
    End Function

End Class
End Namespace
