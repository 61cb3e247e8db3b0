' Builds client script for the page's configured task names and supplies a fixed caption map for
' its controls. FnExecuteTask reads the task name into ViewState, emits a script wrapping the
' split task group, then stores entity column values.
Imports System
Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Configuration.ConfigurationSettings
Imports TTExceptionMgr
Imports TTUtils
Imports TTRboUtils

Namespace WELNONO
Partial Public Class UL_FRWBusnsRuleLink_View
    Inherits System.Web.UI.Page


    Function FnExecuteTask(Optional ByVal IsFromPB As Boolean = False) As String
        Try
            ' ViewState keeps the task name across postbacks; an empty value skips all script
            ' output and storage.
            ViewState("ScrTaskName") = FnRtnColValue("evTaskName")
            If ViewState("ScrTaskName") <> "" Then
                Dim s As String
                ' The text FnSplitTaskGrp returns for "FnExecuteTasks" becomes the script body.
                s = "<SCRIPT language='javascript'>" & FnSplitTaskGrp(ViewState("ScrTaskName"), "FnExecuteTasks") & "</SCRIPT>"
                ' Two keys let both the default and regular calls register a script in one
                ' request, since a repeated key is ignored.
                If Not IsFromPB Then
                    RegisterStartupScript("ExecuteTask", s)
                Else
                    RegisterStartupScript("DefaultExecuteTask", s)
                End If
                ' Called again with an empty second argument; its result is discarded.
                FnSplitTaskGrp(ViewState("ScrTaskName"), "")
                AsgnEntColintoStorage()
            End If
        Catch
            ' A bare Throw rethrows with the original stack trace.
            Throw
        End Try
    End Function


    Function FnXMLforCaption() As String
        Try
            ' Each caption equals its control name except PGCaption, shown as BusinessRules.
            Return "<DETAIL>  <Table>    <PageCtlName>BruleId</PageCtlName>    <PageCtlCaption>BruleId</PageCtlCaption>  </Table>  <Table>    <PageCtlName>CallerType</PageCtlName>    <PageCtlCaption>CallerType</PageCtlCaption>  </Table>  <Table>    <PageCtlName>CallerTypeId</PageCtlName>    <PageCtlCaption>CallerTypeId</PageCtlCaption>  </Table>  <Table>    <PageCtlName>ChkOrder</PageCtlName>    <PageCtlCaption>ChkOrder</PageCtlCaption>  </Table>  <Table>    <PageCtlName>FailureAction</PageCtlName>    <PageCtlCaption>FailureAction</PageCtlCaption>  </Table>  <Table>    <PageCtlName>GRDBRDetails</PageCtlName>    <PageCtlCaption>GRDBRDetails</PageCtlCaption>  </Table>  <Table>    <PageCtlName>Operation</PageCtlName>    <PageCtlCaption>Operation</PageCtlCaption>  </Table>  <Table>    <PageCtlName>OprBrID</PageCtlName>    <PageCtlCaption>OprBrID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>PGCaption</PageCtlName>    <PageCtlCaption>BusinessRules</PageCtlCaption>  </Table>  <Table>    <PageCtlName>SuccessAction</PageCtlName>    <PageCtlCaption>SuccessAction</PageCtlCaption>  </Table></DETAIL>"
        Catch
            Throw
        End Try
    End Function
    Private Function FnExeCuteServerTasks(ByVal TaskName As String)
        Try

        Catch
            Throw
        End Try
    End Function

End Class
End Namespace
