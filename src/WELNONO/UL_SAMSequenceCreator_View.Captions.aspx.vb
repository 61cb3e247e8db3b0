' Supplies a fixed XML list that pairs page control names with caption keys for the sequence
' creator page, as one part of a partial page class. The caption function builds its result purely
' from string literals, so every call returns the same text with no database access or shared
' state. Each Table element holds one PageCtlName and its PageCtlCaption under a single DETAIL
' root.
Imports DBUtil
Imports System.Data.SqlClient
Imports DAL_SysAdmin
Imports System.Web.Services
Imports System.Web.Script.Services
Imports System.Web.HttpContext
Imports System.Web
Imports AjxControls

Namespace WELNONO
Partial Public Class UL_SAMSequenceCreator_View
    Inherits System.Web.UI.Page

  ''' <summary>
  ''' Rows run alphabetically by control name; most captions repeat the name, except InitialVal maps
  ''' to InitialValue and PGCaption maps to SequenceCreator.
  ''' </summary>
  Public Function FnXMLforCaption() As String
    Try
      Return "<DETAIL>" & _
              "  <Table>    <PageCtlName>CurrentVal</PageCtlName>    <PageCtlCaption>CurrentVal</PageCtlCaption>  </Table>" & _
              "  <Table>    <PageCtlName>FormatDigit</PageCtlName>    <PageCtlCaption>FormatDigit</PageCtlCaption>  </Table>" & _
              "  <Table>    <PageCtlName>GRDItems</PageCtlName>    <PageCtlCaption>GRDItems</PageCtlCaption>  </Table>" & _
              "  <Table>    <PageCtlName>IncBy</PageCtlName>    <PageCtlCaption>IncBy</PageCtlCaption>  </Table>" & _
              "  <Table>    <PageCtlName>InitialVal</PageCtlName>    <PageCtlCaption>InitialValue</PageCtlCaption>  </Table>" & _
              "  <Table>    <PageCtlName>Location</PageCtlName>    <PageCtlCaption>Location</PageCtlCaption>  </Table>" & _
              "  <Table>    <PageCtlName>Maximum</PageCtlName>    <PageCtlCaption>Maximum</PageCtlCaption>  </Table>" & _
              "  <Table>    <PageCtlName>OprBrID</PageCtlName>    <PageCtlCaption>OprBrID</PageCtlCaption>  </Table>" & _
              "  <Table>    <PageCtlName>PGCaption</PageCtlName>    <PageCtlCaption>SequenceCreator</PageCtlCaption>  </Table>" & _
              "  <Table>    <PageCtlName>Prefix</PageCtlName>    <PageCtlCaption>Prefix</PageCtlCaption>  </Table>" & _
              "  <Table>    <PageCtlName>PresentMonth</PageCtlName>    <PageCtlCaption>PresentMonth</PageCtlCaption>  </Table>" & _
              "  <Table>    <PageCtlName>PresentYear</PageCtlName>    <PageCtlCaption>PresentYear</PageCtlCaption>  </Table>" & _
              "  <Table>    <PageCtlName>Purpose</PageCtlName>    <PageCtlCaption>Purpose</PageCtlCaption>  </Table>" & _
              "  <Table>    <PageCtlName>SubRules</PageCtlName>    <PageCtlCaption>SubRules</PageCtlCaption>  </Table>" & _
              "  <Table>    <PageCtlName>Sufix</PageCtlName>    <PageCtlCaption>Sufix</PageCtlCaption>  </Table>" & _
              "</DETAIL>"
    Catch
      ' A bare Throw rethrows the caught exception unchanged, keeping its original stack trace.
      Throw
    End Try
  End Function

  ''' <summary>
  ''' With no As clause this returns Object, and the empty body yields Nothing; TaskName is never
  ''' read.
  ''' </summary>
  Private Function FnExeCuteServerTasks(ByVal TaskName As String)
    'Dummy will not be used
  End Function

End Class
End Namespace
