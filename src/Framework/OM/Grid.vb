Namespace WELNONO

    ''' <summary>
    ''' An editable grid: one text box per cell and a delete check box per row; the screen's own "Add" button
    ''' (onclick WGrdAdd) adds a row.
    ''' Its rows travel as &lt;ROWS&gt;&lt;ROW&gt;&lt;Column&gt;value&lt;/Column&gt;..&lt;/ROW&gt;..&lt;/ROWS&gt;, the column names being
    ''' those of the detail table (markup property Columns="ColA,ColB"). The browser keeps the rows in a
    ''' hidden field named after the control and the deleted rows in a second one, and posts both back.
    ''' </summary>
    Public Class Grid
        Inherits WebControls.WebControl
        Implements IPostBackDataHandler

        ''' <summary>
        ''' Suffix that names the second hidden field: a grid whose UniqueID is "GRD1" posts its
        ''' rows under "GRD1" and its deleted rows under "GRD1_DEL". RenderContents and LoadPostData
        ''' both build the name from this constant, so the two must stay in step.
        ''' </summary>
        Private Const StrDelSuffix As String = "_DEL"

        Public Sub New()
            ' The control renders as a div; RenderContents writes the two hidden fields and the
            ' table inside it.
            MyBase.New(HtmlTextWriterTag.Div)
        End Sub

        ' Column names of a row, comma separated.
        Public Property Columns() As String
            Get
                ' Reads as "" when never set, and FnColumns then yields no columns, so the table
                ' has only the Del header.
                Return FnViewStateText("Columns")
            End Get
            Set(ByVal Value As String)
                ViewState("Columns") = Value
            End Set
        End Property

        ''' <summary>
        ''' The rows XML as the server last set it or as the browser last posted it; it is written
        ''' into the first hidden field on each render.
        ''' </summary>
        Public Property GetGridXml() As String
            Get
                Return FnViewStateText("GridXml")
            End Get
            Set(ByVal Value As String)
                ViewState("GridXml") = Value
            End Set
        End Property

        Public Property GetTotXml() As String
            Get
                Return FnViewStateText("TotXml")
            End Get
            Set(ByVal Value As String)
                ViewState("TotXml") = Value
            End Set
        End Property

        ''' <summary>
        ''' The deleted rows XML is rendered twice: into the "_del" hidden field, and into the
        ''' table's data-del attribute. The script reads data-del to keep deletions made on earlier
        ''' round trips when it rebuilds the field.
        ''' </summary>
        Public Property GetDelRows() As String
            Get
                Return FnViewStateText("DelRows")
            End Get
            Set(ByVal Value As String)
                ViewState("DelRows") = Value
            End Set
        End Property

        Public Property GetRecCnt() As Integer
            Get
                ' A grid that was never loaded or posted counts 0 rows.
                If ViewState("RecCnt") Is Nothing Then Return 0
                Return CInt(ViewState("RecCnt"))
            End Get
            Set(ByVal Value As Integer)
                ViewState("RecCnt") = Value
            End Set
        End Property

        Public Sub ClearGrid()
            ' Resetting all four ViewState values makes the next render show an empty table with
            ' empty hidden fields.
            GetGridXml = ""
            GetTotXml = ""
            GetDelRows = ""
            GetRecCnt = 0
        End Sub

        Public Function LoadPostData(ByVal postDataKey As String, ByVal postCollection As Specialized.NameValueCollection) As Boolean _
            Implements IPostBackDataHandler.LoadPostData
            Dim StrRows As String = postCollection(postDataKey)
            ' When the rows field is not in the post, the ViewState values are left as they were
            ' and nothing is reloaded.
            If StrRows Is Nothing Then Return False
            GetGridXml = StrRows
            ' This may be Nothing when the "_DEL" field is not posted; the getter reads it back as
            ' "" either way.
            GetDelRows = postCollection(postDataKey & StrDelSuffix)
            ' The count is recomputed from the posted XML, so unreadable XML gives 0, because
            ' FnRows then returns no nodes.
            GetRecCnt = FnRows(StrRows).Count
            ' Returning False means RaisePostDataChangedEvent is never called for this control, so
            ' the grid raises no change event.
            Return False
        End Function

        Public Sub RaisePostDataChangedEvent() Implements IPostBackDataHandler.RaisePostDataChangedEvent
        End Sub

        Protected Overrides Sub OnPreRender(ByVal e As EventArgs)
            MyBase.OnPreRender(e)
            ' Registering under the type and a fixed key emits the script once per page, however
            ' many grids it has. WGrdSync walks every table row. It skips rows whose cells are all
            ' empty, puts checked rows into the deleted list and the rest into the rows list, and
            ' prepends the deletions already held in data-del. It always writes the rows field as
            ' <ROWS>..</ROWS>, and writes the deleted field as "" when nothing was ever deleted.
            Page.ClientScript.RegisterClientScriptBlock(GetType(Grid), "WELNONOGrid", StrGridScript, True)
        End Sub

        Protected Overrides Sub RenderContents(ByVal writer As HtmlTextWriter)
            Dim StrCols() As String = FnColumns()
            Dim StrId As String = ClientID
            ' The disabled attribute goes on every check box and text box written by this method.
            Dim StrDisabled As String = IIf(Enabled, "", " disabled=""disabled""")

            ' The hidden field is named with UniqueID so that its value comes back as
            ' postCollection(postDataKey). Its id is built from ClientID so that the script can
            ' find it as id+'_rows'.
            writer.Write("<input type=""hidden"" id=""" & StrId & "_rows"" name=""" & UniqueID & """ value=""" & _
                         HttpUtility.HtmlAttributeEncode(GetGridXml) & """ />")
            writer.Write("<input type=""hidden"" id=""" & StrId & "_del"" name=""" & UniqueID & StrDelSuffix & """ value=""" & _
                         HttpUtility.HtmlAttributeEncode(GetDelRows) & """ />")
            ' data-cols tells the script the column order the cell inputs follow; it must match
            ' the text boxes written below.
            writer.Write("<table id=""" & StrId & "_tbl"" data-cols=""" & HttpUtility.HtmlAttributeEncode(String.Join(",", StrCols)) & _
                         """ data-del=""" & HttpUtility.HtmlAttributeEncode(GetDelRows) & """ border=""1"" cellspacing=""0""><tr><th>Del</th>")
            For Each StrCol As String In StrCols
                writer.Write("<th>" & HttpUtility.HtmlEncode(StrCol) & "</th>")
            Next
            writer.Write("</tr>")
            ' Each ROW becomes one table row whose first input is the delete box, which is why the
            ' script reads cell c at input index c+1.
            For Each XRow As XmlNode In FnRows(GetGridXml)
                writer.Write("<tr><td><input type=""checkbox"" onclick=""WGrdSync('" & StrId & "')""" & StrDisabled & " /></td>")
                For Each StrCol As String In StrCols
                    ' A ROW with no element for a column shows an empty text box; extra elements
                    ' in a ROW are not rendered and so are dropped on the next sync.
                    Dim XCell As XmlNode = XRow.SelectSingleNode(StrCol)
                    Dim StrVal As String = ""
                    If Not XCell Is Nothing Then StrVal = XCell.InnerText
                    writer.Write("<td><input type=""text"" value=""" & HttpUtility.HtmlAttributeEncode(StrVal) & _
                                 """ onchange=""WGrdSync('" & StrId & "')""" & StrDisabled & " /></td>")
                Next
                writer.Write("</tr>")
            Next
            writer.Write("</table>")
        End Sub

        Private Function FnColumns() As String()
            Dim LstCols As New List(Of String)
            ' Names are trimmed and blanks dropped, so "ColA, ,ColB " gives {"ColA", "ColB"}.
            For Each StrCol As String In Columns.Split(","c)
                If StrCol.Trim <> "" Then LstCols.Add(StrCol.Trim)
            Next
            Return LstCols.ToArray
        End Function

        Private Function FnViewStateText(ByVal StrKey As String) As String
            If ViewState(StrKey) Is Nothing Then Return ""
            ' Gives "" rather than Nothing for an unset key, so callers can compare with ""
            ' directly.
            Return CStr(ViewState(StrKey))
        End Function

        ' The ROW elements of a grid XML; none for an empty or unreadable value.
        Friend Shared Function FnRows(ByVal StrXml As String) As XmlNodeList
            Dim XDoc As New XmlDocument
            Try
                ' Nothing or whitespace leaves the document without a root, and SelectNodes then
                ' finds nothing.
                If Not StrXml Is Nothing AndAlso StrXml.Trim <> "" Then XDoc.LoadXml(StrXml)
            Catch ex As XmlException
                ' Malformed XML is swallowed and replaced by an empty document, so both rendering
                ' and clsOMBase get an empty row list instead of an exception.
                XDoc = New XmlDocument
            End Try
            ' Only ROW children of a ROWS root count; a document with any other root gives no
            ' rows.
            Return XDoc.SelectNodes("/ROWS/ROW")
        End Function

        ' Client side: rebuilds both hidden fields from the table whenever a cell, a delete box or the row count changes;
        ' a new row takes the values of the page's entry fields named after its columns (TXT<Column>, CBO<Column>, ...),
        ' a check box giving Y or N.
        Private Const StrGridScript As String = _
            "function WGrdEsc(s){return s.replace(/&/g,'&amp;').replace(/</g,'&lt;').replace(/>/g,'&gt;');}" & vbLf & _
            "function WGrdSync(id){var t=document.getElementById(id+'_tbl');var cols=t.getAttribute('data-cols').split(',');" & _
            "var rows='',del='';for(var r=1;r<t.rows.length;r++){var ins=t.rows[r].getElementsByTagName('input');var x='',any=false;" & _
            "for(var c=0;c<cols.length;c++){var v=ins[c+1].value;if(v!=''){any=true;}x+='<'+cols[c]+'>'+WGrdEsc(v)+'</'+cols[c]+'>';}" & _
            "if(!any){continue;}if(ins[0].checked){del+='<ROW>'+x+'</ROW>';}else{rows+='<ROW>'+x+'</ROW>';}}" & _
            "var old=t.getAttribute('data-del').replace(/^<ROWS>|<\/ROWS>$/g,'').replace(/^<ROWS\/>$/,'');" & _
            "document.getElementById(id+'_rows').value='<ROWS>'+rows+'</ROWS>';" & _
            "document.getElementById(id+'_del').value=(old+del=='')?'':'<ROWS>'+old+del+'</ROWS>';}" & vbLf & _
            "function WGrdAdd(id){var t=document.getElementById(id+'_tbl');var n=t.getAttribute('data-cols').split(',').length;" & _
            "var tr=t.insertRow(-1);var td=tr.insertCell(-1);td.innerHTML='<input type=""checkbox"" onclick=""WGrdSync(\''+id+'\')"" />';" & _
            "var cols=t.getAttribute('data-cols').split(','),pf=['TXT','TTN','CBO','TTD','TIM','CHK'];" & _
            "for(var c=0;c<n;c++){td=tr.insertCell(-1);td.innerHTML='<input type=""text"" onchange=""WGrdSync(\''+id+'\')"" />';" & _
            "for(var p=0;p<pf.length;p++){var f=document.getElementById(pf[p]+cols[c]);if(f){td.firstChild.value=(f.type=='checkbox')?(f.checked?'Y':'N'):f.value;break;}}}WGrdSync(id);}"

    End Class

End Namespace
