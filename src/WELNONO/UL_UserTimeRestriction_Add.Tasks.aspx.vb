' Holds the server-side task handling for a user time restriction add page. On a UI event or on
' page init, it passes "evDateTime" with the current date and time to FnChangeColValues, then
' serializes ColnEntVar and dsFlds to XML and sends it to objOMan. The XML that comes back is
' parsed into the same ColnEntVar and dsFlds, and then FnExecuteTask runs. FnExecuteTask reads
' "evTaskName", splits it on "|", and registers startup JavaScript that calls FnExecuteTasks once
' per task. It then passes each task to FnExeCuteServerTasks.
Imports WELNONOFRW.FRW
Imports WELNONOFRW.PageControls
Imports WELNONO.SAM.OM


Namespace WELNONO
Partial Class UL_UserTimeRestriction_Add
    Inherits System.Web.UI.Page


#Region "User Defined Functions"
    ''' <summary>
    ''' Returns ArrInfo(0) from objOMan. FnAssignToDataset must run before serializing so the event
    ''' sees current values, and the returned XML must be parsed before FnExecuteTask so that
    ''' "evTaskName" reflects the reply.
    ''' </summary>
    Public Function FnUIEventRtnFuncs(ByVal CtlName As String, ByVal EventName As String) As String
        Try
            FnAssignToDataset()
            Dim StrSearchXml As String
            ' The timestamp is the date formatted with Global_asax.DateFormat, then two spaces,
            ' then TimeSpan.ToString of the time of day, for example "14:05:09.1234567".
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim ArrInfo() As String
            ArrInfo = objOMan.FnCallFrmUIEvent(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), CtlName, EventName, blnAllowOverride)
            ' ArrInfo needs at least two elements, otherwise indexing ArrInfo(1) throws.
            objXmlMsg.FuncGetXMLString(ArrInfo(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnUIEventRtnFuncs = ArrInfo(0)
            FnExecuteTask()
        Catch
            Throw
        End Try
    End Function


#End Region

    ''' <summary>
    ''' Same round trip as FnUIEventRtnFuncs, but it calls FnInitPage with no control or event name,
    ''' and it does not call FnAssignToDataset first.
    ''' </summary>
    Public Function FnPageInitFuncs() As String
        Try
            Dim ArrInfo() As String
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            ArrInfo = objOMan.FnInitPage(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(ArrInfo(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnPageInitFuncs = ArrInfo(0)
            FnExecuteTask()
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' With a FnName, it builds one call per piece, so "A|B" with "FnExecuteTasks" gives
    ''' "FnExecuteTasks('A');FnExecuteTasks('B');". With an empty FnName, it runs each piece
    ''' server-side and returns Nothing.
    ''' </summary>
    Private Function FnSplitTaskGrp(ByVal [Value] As String, ByVal FnName As String) As String
        Try
            Dim i As Integer
            Dim ArrCount As Integer
            Dim arrSplit() As String
            Dim ClientScript As String
            arrSplit = Split([Value], "|")
            ArrCount = arrSplit.Length - 1
            For i = 0 To ArrCount
                If FnName <> "" Then
                    ClientScript += FnName & "('" & arrSplit(i) & "');"
                Else
                    FnExeCuteServerTasks(arrSplit(i))
                End If
            Next
            Return ClientScript
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' IsFromPB only chooses the startup-script key. ASP.NET registers a given key once per
    ''' request, so separate keys let both scripts appear.
    ''' </summary>
    Public Function FnExecuteTask(Optional ByVal IsFromPB As Boolean = False) As String
        Try
            Dim ClientScript As String
            ViewState("ScrTaskName") = FnRtnColValue("evTaskName")
            ' An empty task name skips both the client script and the server dispatch.
            If ViewState("ScrTaskName") <> "" Then
                ClientScript = "<SCRIPT language='javascript'>" & FnSplitTaskGrp(ViewState("ScrTaskName"), "FnExecuteTasks") & "</SCRIPT>"
                If Not IsFromPB Then
                    Page.RegisterStartupScript("ExecuteTask", ClientScript)
                Else
                    Page.RegisterStartupScript("DefaultExecuteTask", ClientScript)
                End If
                ' The second pass over the same task list runs the tasks server-side and ignores
                ' the return value.
                FnSplitTaskGrp(ViewState("ScrTaskName"), "")
                AsgnEntColintoStorage()
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Maps each page control name to its display caption, with each pair held in a Table element
    ''' under DETAIL.
    ''' </summary>
    Public Function FnXMLforCaption() As String
        Try
            Return "<DETAIL>  <Table>    <PageCtlName>ADDRESS</PageCtlName>    <PageCtlCaption>Grid Details</PageCtlCaption>  </Table>  <Table>    <PageCtlName>AllowHolidayAccess</PageCtlName>    <PageCtlCaption>Allow Holiday Access</PageCtlCaption>  </Table>  <Table>    <PageCtlName>FridayEndTime</PageCtlName>    <PageCtlCaption>Friday End Time</PageCtlCaption>  </Table>  <Table>    <PageCtlName>FridayStartTime</PageCtlName>    <PageCtlCaption>Friday Start Time</PageCtlCaption>  </Table>  <Table>    <PageCtlName>HdnOprBrId</PageCtlName>    <PageCtlCaption>OprBrId</PageCtlCaption>  </Table>  <Table>    <PageCtlName>MondayEndTime</PageCtlName>    <PageCtlCaption>Monday End Time</PageCtlCaption>  </Table>  <Table>    <PageCtlName>MondayStartTime</PageCtlName>    <PageCtlCaption>Monday Start Time</PageCtlCaption>  </Table>  <Table>    <PageCtlName>PGCaption</PageCtlName>    <PageCtlCaption>User Time Restriction</PageCtlCaption>  </Table>  <Table>    <PageCtlName>SaturdayEndTime</PageCtlName>    <PageCtlCaption>Saturday End Time</PageCtlCaption>  </Table>  <Table>    <PageCtlName>SaturdayStartTime</PageCtlName>    <PageCtlCaption>Saturday Start Time</PageCtlCaption>  </Table>  <Table>    <PageCtlName>SundayEndTime</PageCtlName>    <PageCtlCaption>Sunday End Time</PageCtlCaption>  </Table>  <Table>    <PageCtlName>SundayStartTime</PageCtlName>    <PageCtlCaption>Sunday Start Time</PageCtlCaption>  </Table>  <Table>    <PageCtlName>ThursdayEndTime</PageCtlName>    <PageCtlCaption>Thursday End Time</PageCtlCaption>  </Table>  <Table>    <PageCtlName>ThursdayStartTime</PageCtlName>    <PageCtlCaption>Thursday Start Time</PageCtlCaption>  </Table>  <Table>    <PageCtlName>TuesdayEndTime</PageCtlName>    <PageCtlCaption>Tuesday End Time</PageCtlCaption>  </Table>  <Table>    <PageCtlName>TuesdayStartTime</PageCtlName>    <PageCtlCaption>Tuesday Start Time</PageCtlCaption>  </Table>  <Table>    <PageCtlName>UsrId</PageCtlName>    <PageCtlCaption>User ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>WednesdayEndTime</PageCtlName>    <PageCtlCaption>Wednesday End Time</PageCtlCaption>  </Table>  <Table>    <PageCtlName>WednesdayStartTime</PageCtlName>    <PageCtlCaption>Wednesday Start Time</PageCtlCaption>  </Table></DETAIL>"
        Catch
            Throw
        End Try
    End Function
#Region "Server Side Function Used for the dropdown"

    ''' <summary>
    ''' The Select has no Case branches, so any task name passed here falls through without action.
    ''' </summary>
    Private Function FnExeCuteServerTasks(ByVal TaskName As String)
        Select Case TaskName
        End Select
    End Function
#End Region
End Class
End Namespace
