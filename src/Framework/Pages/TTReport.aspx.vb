' Stands in for the report viewer the screens open on Print: it shows the record the object manager left in the session.
Namespace WELNONO
    '----------------------------------------------------------------------------------------------------------------------
    'CLASS         : TTReport
    'PURPOSE       : Shows Session("TTReport") (the DETAIL of the printed record): each table as field/value rows, each
    '                grid's rows as a table of their own
    '----------------------------------------------------------------------------------------------------------------------
    Public Class TTReport
        Inherits System.Web.UI.Page

        Protected WithEvents litReport As WebControls.Literal

        Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
            Dim StrHtml As New System.Text.StringBuilder
            Dim XDetail As New XmlDocument
            Try
                If CStr(Session("TTReport")) = "" Then
                    litReport.Text = "No report to show"
                    Exit Sub
                End If
                XDetail.LoadXml(CStr(Session("TTReport")))
                For Each XTable As XmlNode In XDetail.DocumentElement.ChildNodes
                    StrHtml.Append("<h3>" & HttpUtility.HtmlEncode(XTable.Name) & "</h3><table border=""1"" cellspacing=""0"">")
                    For Each XField As XmlNode In XTable.ChildNodes
                        If XField.InnerText.StartsWith("<ROWS") Then
                            StrHtml.Append("<tr><th>" & HttpUtility.HtmlEncode(XField.Name) & "</th><td>" & FnRowsTable(XField.InnerText) & "</td></tr>")
                        ElseIf XField.InnerText <> "" Then
                            StrHtml.Append("<tr><th>" & HttpUtility.HtmlEncode(XField.Name) & "</th><td>" & HttpUtility.HtmlEncode(XField.InnerText) & "</td></tr>")
                        End If
                    Next
                    StrHtml.Append("</table>")
                Next
                litReport.Text = StrHtml.ToString
            Catch ex As Exception
                WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
                Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, "en", ex)
                Response.Redirect("/Includes/TTErrPage.aspx")
            End Try
        End Sub

        ' A grid's rows (<ROWS><ROW><Col>v</Col>..</ROW>..</ROWS>) as a table under their column names (every name that a
        ' row holds), a cell left empty where a row has no value; "no rows" for an empty grid.
        Private Function FnRowsTable(ByVal StrRows As String) As String
            Dim XRows As XmlNodeList = WELNONO.Grid.FnRows(StrRows)
            Dim LstCols As New List(Of String)
            If XRows.Count = 0 Then Return "no rows"
            For Each XRow As XmlNode In XRows
                For Each XCell As XmlNode In XRow.ChildNodes
                    If Not LstCols.Contains(XCell.Name) Then LstCols.Add(XCell.Name)
                Next
            Next
            Dim StrHtml As New System.Text.StringBuilder("<table border=""1"" cellspacing=""0""><tr>")
            For Each StrCol As String In LstCols
                StrHtml.Append("<th>" & HttpUtility.HtmlEncode(StrCol) & "</th>")
            Next
            StrHtml.Append("</tr>")
            For Each XRow As XmlNode In XRows
                StrHtml.Append("<tr>")
                For Each StrCol As String In LstCols
                    Dim XCell As XmlNode = XRow.SelectSingleNode(StrCol)
                    Dim StrVal As String = ""
                    If Not XCell Is Nothing Then StrVal = XCell.InnerText
                    StrHtml.Append("<td>" & HttpUtility.HtmlEncode(StrVal) & "</td>")
                Next
                StrHtml.Append("</tr>")
            Next
            Return StrHtml.Append("</table>").ToString
        End Function

    End Class
End Namespace
