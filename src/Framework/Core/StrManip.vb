Namespace WELNONOFRW.FRW.TTDeveloper
    '----------------------------------------------------------------------------------------------------------------------
    'CLASS         : StrManip
    'PURPOSE       : Resource texts of the screens and the XML to DataSet conversion of the list items
    '----------------------------------------------------------------------------------------------------------------------
    Public Class StrManip
        'Language whose rows stand in for a language that has none
        Private Const StrDefLangId As String = "EN"

        Public Sub New()
        End Sub

        '----------------------------------------------------------------------------------------------------------------------
        'FUNCTION      : FNReadResource
        'PURPOSE       : The text of Key and Kind (CAPTION, MSG) in the language Lang, else in the default language;
        '                "" when the table has none, so the screen keeps its own English text
        '----------------------------------------------------------------------------------------------------------------------
        Public Function FNReadResource(ByVal Key As String, ByVal Lang As String, ByVal Kind As String) As String
            Dim cnnRes As System.Data.SqlClient.SqlConnection = Nothing
            Dim cmdRes As System.Data.SqlClient.SqlCommand
            Dim dtrRes As System.Data.SqlClient.SqlDataReader
            Dim StrResValue As String = ""
            Dim StrLang As String
            Try
                StrLang = UCase(Trim(CStr(IIf(Lang Is Nothing, "", Lang))))
                cnnRes = WELNONO.Global_asax.FnGetConnection()
                cmdRes = New System.Data.SqlClient.SqlCommand("SELECT LangId, ResValue FROM FRW_tResource WHERE ResKey = @ResKey AND ResKind = @ResKind", cnnRes)
                cmdRes.Parameters.AddWithValue("@ResKey", Key)
                cmdRes.Parameters.AddWithValue("@ResKind", Kind)
                dtrRes = cmdRes.ExecuteReader()
                While dtrRes.Read()
                    If UCase(Trim(CStr(dtrRes("LangId")))) = StrLang Then
                        StrResValue = CStr(dtrRes("ResValue"))
                        Exit While
                    ElseIf UCase(Trim(CStr(dtrRes("LangId")))) = StrDefLangId Then
                        StrResValue = CStr(dtrRes("ResValue"))
                    End If
                End While
                dtrRes.Close()
                cmdRes.Dispose()
                Return StrResValue
            Catch
                Throw
            Finally
                If Not cnnRes Is Nothing Then cnnRes.Close()
            End Try
        End Function

        '----------------------------------------------------------------------------------------------------------------------
        'FUNCTION      : FnXMLToDS
        'PURPOSE       : Loads the XML (with the XSD Schema when given) into a new DataSet; no XML gives a DataSet
        '                with no tables, never Nothing
        '----------------------------------------------------------------------------------------------------------------------
        Public Function FnXMLToDS(ByVal Xml As String, Optional ByVal Schema As String = "") As DataSet
            Dim dsXml As New DataSet
            Try
                If Not Schema Is Nothing AndAlso Schema.Trim <> "" Then
                    dsXml.ReadXmlSchema(New System.IO.StringReader(Schema))
                End If
                If Not Xml Is Nothing AndAlso Xml.Trim <> "" Then
                    dsXml.ReadXml(New System.IO.StringReader(Xml))
                End If
                Return dsXml
            Catch
                Throw
            End Try
        End Function
    End Class
End Namespace
