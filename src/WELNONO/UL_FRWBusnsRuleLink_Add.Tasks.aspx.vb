' Builds and runs the page's task list. A pipe-separated task string read from the evTaskName
' column is kept in view state and turned into a startup script that calls FnExecuteTasks once per
' task. The same string is then split again with an empty function name, which hands each task to
' FnExeCuteServerTasks. FnXMLforCaption supplies fixed control-name-to-caption pairs as XML.
Imports System
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data.OleDb

Namespace WELNONO
Partial Class UL_FRWBusnsRuleLink_Add
	Inherits System.Web.UI.Page

#Region "Tasks"

#Region "SplitTasks"
	''' <summary>
	''' With a function name it returns concatenated client calls, so "A|B" with FnName "F" gives
	''' "F('A');F('B');". With an empty name it only dispatches each piece to the server handler,
	''' and the return value is never assigned.
	''' </summary>
	Private Function FnSplitTaskGrp(ByVal Value As String, ByVal FnName As String) As String
		Try

			Dim strToSplit() As String
			Dim intIndex As Integer
			Dim intMaxLength As Integer
			strToSplit = Split(Value, "|")
			intMaxLength = (strToSplit.Length) - 1
			For intIndex = 0 To intMaxLength
				If FnName <> "" Then

					FnSplitTaskGrp = FnSplitTaskGrp & FnName & "('" & strToSplit(intIndex) & "');"
				Else
					Call FnExeCuteServerTasks(strToSplit(intIndex))
				End If
			Next
		Catch
			Throw
		End Try
	End Function
#End Region

#Region "Client Tasks"

	Public Function FnExecuteTask(Optional ByVal IsFromPB As Boolean = False) As String
		Try
			Me.ViewState("ScrTaskName") = FnRtnColValue("evTaskName")

			' An empty task string registers no script and dispatches nothing.
			If Me.ViewState("ScrTaskName") <> "" Then
				Dim Load_Script As String = ""
				Load_Script = "<SCRIPT language='javascript'>" + FnSplitTaskGrp(Me.ViewState("ScrTaskName"), "FnExecuteTasks") & "</SCRIPT>"

				' The two keys let a postback-originated script and a normal one coexist, since
				' RegisterStartupScript ignores a second registration under an existing key.
				If IsFromPB = False Then
					RegisterStartupScript("ExecuteTask", Load_Script)
				Else
					RegisterStartupScript("DefaultExecuteTask", Load_Script)
				End If
				' Second pass over the same string, this time sending each task to the server
				' handler.
				Call FnSplitTaskGrp(Me.ViewState("ScrTaskName"), "")

				Call AsgnEntColintoStorage()
			End If
		Catch
			Throw
		End Try
	End Function

	Public Function FnXMLforCaption() As String
		Try
			' Each Table pairs a control name with its caption, so ChkOrder is shown as CheckOrder
			' and PGCaption as BusinessRulesLink.
			Return "<DETAIL>  <Table>    <PageCtlName>BruleId</PageCtlName>    <PageCtlCaption>BruleId</PageCtlCaption>  </Table>  <Table>    <PageCtlName>CallerType</PageCtlName>    <PageCtlCaption>CallerType</PageCtlCaption>  </Table>  <Table>    <PageCtlName>CallerTypeId</PageCtlName>    <PageCtlCaption>CallerTypeId</PageCtlCaption>  </Table>  <Table>    <PageCtlName>ChkOrder</PageCtlName>    <PageCtlCaption>CheckOrder</PageCtlCaption>  </Table>  <Table>    <PageCtlName>FailureAction</PageCtlName>    <PageCtlCaption>FailureAction</PageCtlCaption>  </Table>  <Table>    <PageCtlName>GRDBRDetails</PageCtlName>    <PageCtlCaption>GRDBRDetails</PageCtlCaption>  </Table>  <Table>    <PageCtlName>Operation</PageCtlName>    <PageCtlCaption>Operation</PageCtlCaption>  </Table>  <Table>    <PageCtlName>OprBrID</PageCtlName>    <PageCtlCaption>OprBrID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>PGCaption</PageCtlName>    <PageCtlCaption>BusinessRulesLink</PageCtlCaption>  </Table>  <Table>    <PageCtlName>SuccessAction</PageCtlName>    <PageCtlCaption>SuccessAction</PageCtlCaption>  </Table></DETAIL>"
		Catch
			Throw
		End Try
	End Function
#End Region

#Region "Server Tasks"
	Private Function FnExeCuteServerTasks(ByVal TaskName As String)
		Try

		Catch e As Exception
					Throw
		End Try
	End Function
#End Region
#End Region
End Class
End Namespace
