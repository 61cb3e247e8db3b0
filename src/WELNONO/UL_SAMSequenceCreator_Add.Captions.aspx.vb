' Adds to a partial ASP.NET page class a function that returns a fixed XML caption table. The
' table pairs page control names with caption keys. Nothing in the function reads request, page or
' database state, so each call returns identical text.
Imports System.Data.SqlClient
Imports TTUtils
Imports TTUtils.WebUIControls
Imports Resources
Imports System.Web.UI
Imports TTUtils.CultureInfo
Imports DevExpress.Web.ASPxGridView
Imports DevExpress.Web.ASPxEditors
Imports ServerHandAsixDemo.Pages
Namespace WELNONO
Partial Class UL_SAMSequenceCreator_Add
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Builds a DETAIL root holding fifteen Table entries, one per control, ordered alphabetically
    ''' by PageCtlName. Most captions repeat the control name, but three differ: InitialVal maps to
    ''' InitialValue, PGCaption maps to SequenceCreator, and GRDItems has an empty self-closing
    ''' PageCtlCaption element. Any code reading this must therefore handle a caption element with
    ''' no text.
    ''' </summary>
    Public Function FnXMLforCaption() As String
        ' Any exception caught below is passed straight on, so callers see the same exception they
        ' would see without this block.
        Try
            Dim VarXMLforCaption As String

            ' The pieces are joined with & and line continuations, so the leading spaces inside
            ' each literal become part of the result. For example, the text begins "<DETAIL>
            ' <Table>    <PageCtlName>", and XML readers that keep whitespace will see those runs
            ' as text between elements. When adding a control, insert a complete Table block with
            ' both child elements so the markup stays well formed.
            VarXMLforCaption = "<DETAIL>" & _
                             "  <Table>" & _
                             "    <PageCtlName>CurrentVal</PageCtlName>" & _
                             "    <PageCtlCaption>CurrentVal</PageCtlCaption>" & _
                             "  </Table>" & _
                             "  <Table>" & _
                             "    <PageCtlName>FormatDigit</PageCtlName>" & _
                             "    <PageCtlCaption>FormatDigit</PageCtlCaption>" & _
                             "  </Table>" & _
                             "  <Table>" & _
                             "    <PageCtlName>GRDItems</PageCtlName>" & _
                             "    <PageCtlCaption />" & _
                             "  </Table>" & _
                             "  <Table>" & _
                             "    <PageCtlName>IncBy</PageCtlName>" & _
                             "    <PageCtlCaption>IncBy</PageCtlCaption>" & _
                             "  </Table>" & _
                             "  <Table>" & _
                             "    <PageCtlName>InitialVal</PageCtlName>" & _
                             "    <PageCtlCaption>InitialValue</PageCtlCaption>" & _
                             "  </Table>" & _
                             "  <Table>" & _
                             "    <PageCtlName>Location</PageCtlName>" & _
                             "    <PageCtlCaption>Location</PageCtlCaption>" & _
                             "  </Table>" & _
                             "  <Table>" & _
                             "    <PageCtlName>Maximum</PageCtlName>" & _
                             "    <PageCtlCaption>Maximum</PageCtlCaption>" & _
                             "  </Table>" & _
                             "  <Table>" & _
                             "    <PageCtlName>OprBrID</PageCtlName>" & _
                             "    <PageCtlCaption>OprBrID</PageCtlCaption>" & _
                             "  </Table>" & _
                             "  <Table>" & _
                             "    <PageCtlName>PGCaption</PageCtlName>" & _
                             "    <PageCtlCaption>SequenceCreator</PageCtlCaption>" & _
                             "  </Table>" & _
                             "  <Table>" & _
                             "    <PageCtlName>Prefix</PageCtlName>" & _
                             "    <PageCtlCaption>Prefix</PageCtlCaption>" & _
                             "  </Table>" & _
                             "  <Table>" & _
                             "    <PageCtlName>PresentMonth</PageCtlName>" & _
                             "    <PageCtlCaption>PresentMonth</PageCtlCaption>" & _
                             "  </Table>" & _
                             "  <Table>" & _
                             "    <PageCtlName>PresentYear</PageCtlName>" & _
                             "    <PageCtlCaption>PresentYear</PageCtlCaption>" & _
                             "  </Table>" & _
                             "  <Table>" & _
                             "    <PageCtlName>Purpose</PageCtlName>" & _
                             "    <PageCtlCaption>Purpose</PageCtlCaption>" & _
                             "  </Table>" & _
                             "  <Table>" & _
                             "    <PageCtlName>SubRules</PageCtlName>" & _
                             "    <PageCtlCaption>SubRules</PageCtlCaption>" & _
                             "  </Table>" & _
                             "  <Table>" & _
                             "    <PageCtlName>Sufix</PageCtlName>" & _
                             "    <PageCtlCaption>Sufix</PageCtlCaption>" & _
                             "  </Table>" & _
                             "</DETAIL>"
            ' Returns the whole concatenated literal as one string.
            Return VarXMLforCaption
        Catch ex As Exception
            ' A bare Throw keeps the original stack trace, unlike Throw ex, which would reset it
            ' to this line.
            Throw
        End Try
    End Function

    ''TTL - Form Specific Codes - TTL''

    Private Function FnExeCuteServerTasks(ByVal TaskName As String) As Object

    End Function

End Class
End Namespace
