Namespace WELNONOFRW.FRW.TTXMLMessage

    ''' <summary>
    ''' Builds and reads the message that passes between a page and its object manager:
    ''' &lt;MESSAGE&gt;&lt;ENTVARS&gt;&lt;ENTVAR NAME="evUsrId"&gt;..&lt;/ENTVAR&gt;..&lt;/ENTVARS&gt;&lt;DETAIL&gt;..&lt;/DETAIL&gt;&lt;ERRMSG&gt;..&lt;/ERRMSG&gt;&lt;/MESSAGE&gt;
    ''' </summary>
    Public Class clsXMLMessage

        ''' <summary>
        ''' Reply parsing starts from this block, and FnErrMsgNode falls back to it. Callers
        ''' therefore get a well-formed ERRMSG element even when the message has none.
        ''' </summary>
        Public Const StrEmptyErrMsg As String = "<ERRMSG></ERRMSG>"

        '----------------------------------------------------------------------------------------------------------------------
        'FUNCTION      : FuncSetXMLString
        'PURPOSE       : Serialises the entity variables, the DETAIL dataset and the ERRMSG block into one message
        '----------------------------------------------------------------------------------------------------------------------
        Public Function FuncSetXMLString(ByVal ColnEntVar() As Collection, ByVal dsFlds As DataSet, ByVal StrErrMsg As String) As String
            Try
                Dim XDoc As New XmlDocument
                Dim XRoot As XmlElement = XDoc.CreateElement("MESSAGE")
                XDoc.AppendChild(XRoot)

                Dim XEntVars As XmlElement = XDoc.CreateElement("ENTVARS")
                XRoot.AppendChild(XEntVars)
                ' Each non-Nothing collection in the array becomes one ENTVAR, in index order, and
                ' Nothing slots are skipped. A missing NAME or INNERTEXT key is written as ""
                ' through FnItemText.
                If Not ColnEntVar Is Nothing Then
                    For i As Integer = 0 To UBound(ColnEntVar)
                        If Not ColnEntVar(i) Is Nothing Then
                            Dim XEntVar As XmlElement = XDoc.CreateElement("ENTVAR")
                            XEntVar.SetAttribute("NAME", FnItemText(ColnEntVar(i), "NAME"))
                            XEntVar.InnerText = FnItemText(ColnEntVar(i), "INNERTEXT")
                            XEntVars.AppendChild(XEntVar)
                        End If
                    Next
                End If

                ' DETAIL is appended even when dsFlds is Nothing, so the message keeps the same
                ' shape and the reader can select it.
                Dim XDetail As XmlElement = XDoc.CreateElement("DETAIL")
                XRoot.AppendChild(XDetail)
                If Not dsFlds Is Nothing Then
                    Dim XData As New XmlDocument
                    ' GetXml wraps the rows in an element named after DataSetName. Only its
                    ' element children are copied. For example, a dataset with two rows in table
                    ' Fld yields DETAIL holding two Fld elements, whatever the dataset is called.
                    XData.LoadXml(dsFlds.GetXml())
                    For Each XNode As XmlNode In XData.DocumentElement.ChildNodes
                        If XNode.NodeType = XmlNodeType.Element Then
                            ' The nodes belong to XData, so they must be imported as deep copies
                            ' before XDoc can accept them.
                            XDetail.AppendChild(XDoc.ImportNode(XNode, True))
                        End If
                    Next
                End If

                ' FnErrMsgNode builds its element in a separate document, so it is imported as
                ' well, and ERRMSG is placed after DETAIL.
                XRoot.AppendChild(XDoc.ImportNode(FnErrMsgNode(StrErrMsg), True))
                Return XDoc.OuterXml
            Catch
                Throw
            End Try
        End Function

        '----------------------------------------------------------------------------------------------------------------------
        'FUNCTION      : FuncGetXMLString
        'PURPOSE       : Loads an object manager reply back into the entity variables, the DETAIL dataset and the ERRMSG
        '----------------------------------------------------------------------------------------------------------------------
        Public Function FuncGetXMLString(ByVal Xml As String, ByRef ColnEntVar() As Collection, ByRef dsFlds As DataSet, _
                                         ByRef StrRtnErrMsg As String, ByVal StrDetXmlSchema As String) As Boolean
            Try
                ' This is set first so that the early False return, or a thrown load error, leaves
                ' the caller holding the empty block rather than its previous value.
                StrRtnErrMsg = StrEmptyErrMsg
                ' A blank reply returns False without touching ColnEntVar or dsFlds.
                If Xml Is Nothing OrElse Xml.Trim = "" Then Return False

                Dim XDoc As New XmlDocument
                XDoc.LoadXml(Xml)
                Dim XRoot As XmlElement = XDoc.DocumentElement

                ' Only names already in the caller's array are updated. ENTVARs with unknown names
                ' are ignored, and every entry that shares a name receives the value.
                If Not ColnEntVar Is Nothing Then
                    For Each XEntVar As XmlElement In XRoot.SelectNodes("ENTVARS/ENTVAR")
                        Dim StrName As String = XEntVar.GetAttribute("NAME")
                        For i As Integer = 0 To UBound(ColnEntVar)
                            If Not ColnEntVar(i) Is Nothing AndAlso FnItemText(ColnEntVar(i), "NAME") = StrName Then
                                ' A Collection item cannot be overwritten by key, so the old value
                                ' is removed and the new one added under the same INNERTEXT key.
                                ColnEntVar(i).Remove("INNERTEXT")
                                ColnEntVar(i).Add(XEntVar.InnerText, "INNERTEXT")
                            End If
                        Next
                    Next
                End If

                Dim XDetail As XmlNode = XRoot.SelectSingleNode("DETAIL")
                ' The tables come from the page's XSD, else from the dataset the page holds; only without either are
                ' they inferred from the reply.
                If Not XDetail Is Nothing Then
                    Dim dsNew As DataSet = Nothing
                    ' An XSD wins over the page's dataset, and inference is used only when neither
                    ' exists.
                    If Not StrDetXmlSchema Is Nothing AndAlso StrDetXmlSchema.Trim <> "" Then
                        dsNew = New DataSet
                        dsNew.ReadXmlSchema(New IO.StringReader(StrDetXmlSchema))
                    ElseIf Not dsFlds Is Nothing Then
                        ' Clone copies tables and columns but no rows, so the reply's rows replace
                        ' the page's old rows instead of adding to them.
                        dsNew = dsFlds.Clone()
                    End If
                    If Not dsNew Is Nothing Then
                        ' IgnoreSchema loads only elements that match the existing tables and
                        ' columns, and other reply data is dropped.
                        dsNew.ReadXml(New IO.StringReader(XDetail.OuterXml), XmlReadMode.IgnoreSchema)
                    ElseIf XDetail.HasChildNodes Then
                        dsNew = New DataSet
                        dsNew.ReadXml(New IO.StringReader(XDetail.OuterXml), XmlReadMode.InferSchema)
                    End If
                    If Not dsNew Is Nothing Then
                        ' The name is set for every source, so the dataset's own GetXml has a
                        ' DETAIL root.
                        dsNew.DataSetName = "DETAIL"
                        dsFlds = dsNew
                    End If
                End If

                ' A missing ERRMSG passes "" to FnErrMsgNode, which returns the empty element.
                StrRtnErrMsg = FnErrMsgNode(FnNodeXml(XRoot.SelectSingleNode("ERRMSG"))).OuterXml
                Return True
            Catch
                Throw
            End Try
        End Function

        ' Reads one keyed item of an entity variable as text; a missing key or Nothing gives "".
        Private Function FnItemText(ByVal ColnItem As Collection, ByVal StrKey As String) As String
            ' Callers check for Nothing before calling, so ColnItem is never Nothing here.
            If Not ColnItem.Contains(StrKey) Then Return ""
            Dim ObjValue As Object = ColnItem(StrKey)
            ' DBNull values are also read as "", so database-sourced values do not print as text.
            If ObjValue Is Nothing OrElse IsDBNull(ObjValue) Then Return ""
            Return ObjValue.ToString
        End Function

        Private Function FnNodeXml(ByVal XNode As XmlNode) As String
            If XNode Is Nothing Then Return ""
            Return XNode.OuterXml
        End Function

        ' The ERRMSG element of StrErrMsg, or an empty ERRMSG element when StrErrMsg holds none.
        Private Function FnErrMsgNode(ByVal StrErrMsg As String) As XmlElement
            Dim XDoc As New XmlDocument
            ' Malformed XML is replaced with an empty document so that the fallback below applies.
            If Not StrErrMsg Is Nothing AndAlso StrErrMsg.Trim <> "" Then
                Try
                    XDoc.LoadXml(StrErrMsg)
                Catch ex As XmlException
                    XDoc = New XmlDocument
                End Try
            End If
            ' A well-formed string with another root, such as "<ERR>x</ERR>", is also replaced by
            ' the empty block.
            If XDoc.DocumentElement Is Nothing OrElse XDoc.DocumentElement.Name <> "ERRMSG" Then
                XDoc = New XmlDocument
                XDoc.LoadXml(StrEmptyErrMsg)
            End If
            ' This makes "<ERRMSG/>" serialise as "<ERRMSG></ERRMSG>", matching StrEmptyErrMsg.
            If Not XDoc.DocumentElement.HasChildNodes Then XDoc.DocumentElement.IsEmpty = False
            ' The element still belongs to XDoc, so callers either import it or read its OuterXml.
            Return XDoc.DocumentElement
        End Function

    End Class

End Namespace
