Namespace WELNONO.SAM.OM

    ''' <summary>
    ''' The object manager every entry screen talks to. A screen names, in its constructor, the DETAIL table that holds
    ''' its record with the key fields, the other single-row tables stored under the same key, and its grids (the
    ''' TBLCONTROL-style columns &lt;G&gt;_GrdXml .. and the table their rows go to). The record keeps its state in
    ''' RecStatus (D draft, U unauthorised, A authorised, R rejected), ModifiedBy and ModifiedDate; every version it
    ''' replaces goes to SAM_tRecHistory. All replies are String(): (0) "-1" when done, (1) the reply message.
    ''' </summary>
    Public MustInherit Class clsOMBase

        Private StrXmlSchema As String
        Private StrXmlCaption As String

        ''' <summary>
        ''' Name of the DETAIL child element that holds the record's fields; FnKeyValues reads the
        ''' keys from it.
        ''' </summary>
        Private StrRecTable As String
        Private StrRecDbTable As String
        ''' <summary>
        ''' Key column names in order, set by ProcSetRecord. Every key array passed around
        ''' (FnKeyValues, FnKeyParams, history KeyValue) is indexed in parallel with it, so
        ''' ProcSetRecord must run in the derived constructor before any public call.
        ''' </summary>
        Private StrKeyCols() As String
        ''' <summary>
        ''' Each entry is {DETAIL element name, database table}.
        ''' </summary>
        Private LstTables As New List(Of String())
        ''' <summary>
        ''' Each entry is {grid name, holder element name, database table}; grid rows are kept apart
        ''' from the single-row tables.
        ''' </summary>
        Private LstGrids As New List(Of String())

        ''' <summary>
        ''' Shared by every screen and request: an empty result set per database table name,
        ''' compared without case. Once read, a table's column list is kept for the life of the
        ''' process; FnDbColumns locks it for each lookup.
        ''' </summary>
        Private Shared DicColumns As New Dictionary(Of String, DataTable)(StringComparer.OrdinalIgnoreCase)
        ''' <summary>
        ''' These columns go to the ENTVARS evRec* variables rather than into the record element.
        ''' ProcInsertRecord sets them, and the G/U/H lists show them.
        ''' </summary>
        Private Shared ReadOnly StrStatusCols() As String = {"RecStatus", "ModifiedBy", "ModifiedDate"}
        ''' <summary>
        ''' Grid rows are ordered by this column. It is left out of the grid XML and reassigned as
        ''' 1..n on every save.
        ''' </summary>
        Private Const StrRowNoCol As String = "RowNo"

        ' DETAIL XSD of the screen (set by the page on every request)
        Public Property ScrXmlSchema() As String
            Get
                Return StrXmlSchema
            End Get
            Set(ByVal Value As String)
                StrXmlSchema = Value
            End Set
        End Property

        ' Localised captions of the screen (set by the page on every request)
        Public Property ScrXmlCaption() As String
            Get
                Return StrXmlCaption
            End Get
            Set(ByVal Value As String)
                StrXmlCaption = Value
            End Set
        End Property

#Region "Screen Configuration"

        ' The DETAIL table holding the record and its key fields, and the database table it is kept in.
        Protected Sub ProcSetRecord(ByVal StrDsTable As String, ByVal StrDbTable As String, ByVal ParamArray StrKeys() As String)
            StrRecTable = StrDsTable
            StrRecDbTable = StrDbTable
            ' The ParamArray becomes the key order: ProcSetRecord("X", "Y", "BrID", "PrdID") gives
            ' keys {"BrID", "PrdID"}.
            StrKeyCols = StrKeys
        End Sub

        ' Another single-row DETAIL table, kept in StrDbTable under the record's key.
        Protected Sub ProcAddTable(ByVal StrDsTable As String, ByVal StrDbTable As String)
            LstTables.Add(New String() {StrDsTable, StrDbTable})
        End Sub

        ' A grid: StrHolder holds StrGrid_GrdXml/_TotXml/_DelRows/_GridRecCnt; its rows are kept in StrDbTable under the
        ' record's key, numbered by RowNo.
        Protected Sub ProcAddGrid(ByVal StrGrid As String, ByVal StrHolder As String, ByVal StrDbTable As String)
            LstGrids.Add(New String() {StrGrid, StrHolder, StrDbTable})
        End Sub

#End Region

#Region "Object Manager Calls"

        '----------------------------------------------------------------------------------------------------------------------
        'FUNCTION      : FnFetchFrmDB
        'PURPOSE       : Read path: N checks the key is free, M/V/D read the record, G the draft, U the unauthorised
        '                record and H its last replaced version. A row picked in the G/U/H list (TBLCONTROLDEF.HDU_PK_ID,
        '                see FnGHUList) names the record, or for H the version, in place of the typed key; it is spent here.
        '----------------------------------------------------------------------------------------------------------------------
        Public Function FnFetchFrmDB(ByVal Xml As String, Optional ByVal AllowOverride As Boolean = False) As String()
            Try
                Dim XDoc As XmlDocument = FnLoadMessage(Xml)
                ' Only the last letter of evOprtnTag is read, so "G" and any longer tag ending in
                ' G both fetch a draft; an empty tag gives "" and reaches Case Else.
                Dim StrAction As String = Right(FnEntVar(XDoc, "evOprtnTag"), 1)
                Dim StrPickId As String = ""
                Dim XPick As XmlNode = XDoc.DocumentElement.SelectSingleNode("DETAIL/*/HDU_PK_ID")
                ' "GUH".Contains("") is True, so the empty-action test keeps an empty tag from
                ' spending a pick.
                If Not XPick Is Nothing AndAlso StrAction <> "" AndAlso "GUH".Contains(StrAction) Then
                    StrPickId = XPick.InnerText
                    ' Clearing the pick means it is used once: the reply no longer carries it, and
                    ' the next request falls back to the typed key.
                    XPick.InnerText = ""
                End If
                If StrPickId <> "" AndAlso StrAction <> "H" Then
                    Dim StrPicked() As String = StrPickId.Split("|"c)
                    ' The picked ID is split on "|" and mapped by position onto the key fields:
                    ' "P1|C7" over {PrdID, PrdChrgID} sets PrdID=P1 and PrdChrgID=C7. Math.Min
                    ' ignores surplus parts and leaves unmatched keys as typed.
                    For i As Integer = 0 To Math.Min(StrPicked.Length, StrKeyCols.Length) - 1
                        ProcSetField(FnTableElement(XDoc, StrRecTable), StrKeyCols(i), StrPicked(i))
                    Next
                End If
                Dim StrKeys() As String = FnKeyValues(XDoc)
                Dim StrMsg As String = FnCheckKeys(StrKeys)
                ' An H with a picked HistId passes even with empty key fields, because the version
                ' is then looked up by HistId alone.
                If StrMsg <> "" AndAlso Not (StrAction = "H" AndAlso StrPickId <> "") Then Return FnReply(XDoc, False, "Validations", StrMsg)

                Using cnn As SqlClient.SqlConnection = WELNONO.Global_asax.FnGetConnection()
                    ' The record is read once for every action; H does not use it.
                    Dim drRec As DataRow = FnReadRecord(cnn, StrKeys)
                    Select Case StrAction
                        Case "N"
                            If Not drRec Is Nothing Then Return FnReply(XDoc, False, "Validations", FnKeyText(StrKeys) & " already exists")
                            ' N clears the status variables, so the page treats the key as a new
                            ' record.
                            ProcSetStatusVars(XDoc, "", "", "", "")
                            Return FnReply(XDoc, True, "", "")
                        Case "H"
                            ' The query filters by HistId when a version was picked and by the
                            ' joined key otherwise, newest first, and only the first row is used.
                            ' With no pick, Val("") gives 0 and @HistId is passed but not
                            ' referenced.
                            Dim dtHist As DataTable = FnSelect(cnn, "SELECT RecStatus, ModifiedBy, ModifiedDate, HistDetail FROM SAM_tRecHistory" & _
                                                               " WHERE TableName = @TableName AND " & IIf(StrPickId <> "", "HistId = @HistId", "KeyValue = @KeyValue") & _
                                                               " ORDER BY HistId DESC", "@TableName", StrRecDbTable, "@HistId", CInt(Val(StrPickId)), _
                                                               "@KeyValue", String.Join("|", StrKeys))
                            If dtHist.Rows.Count = 0 Then Return FnReply(XDoc, False, "Validations", "No history for " & FnKeyText(StrKeys))
                            Dim XHist As New XmlDocument
                            ' HistDetail holds the DETAIL element ProcSaveHistory stored; each
                            ' child is one table element.
                            XHist.LoadXml(FnDbText(dtHist.Rows(0)("HistDetail")))
                            ' The record's tables are replaced; the grid holders only get the grid columns.
                            For Each XTable As XmlNode In XHist.DocumentElement.ChildNodes
                                Dim XCur As XmlElement = FnTableElement(XDoc, XTable.Name)
                                ' Only the record element and the single-row tables are emptied
                                ' before copying, so their stale fields do not survive. Grid
                                ' holders keep their other fields. The name match is
                                ' case-sensitive.
                                If XTable.Name = StrRecTable OrElse LstTables.Exists(Function(t) t(0) = XTable.Name) Then XCur.RemoveAll()
                                For Each XField As XmlNode In XTable.ChildNodes
                                    ProcSetField(XCur, XField.Name, XField.InnerText)
                                Next
                            Next
                            With dtHist.Rows(0)
                                ' Status comes from the history row, and evRecModifiedStatus is
                                ' "N" here, where a fetch or save sets "Y".
                                ProcSetStatusVars(XDoc, FnDbText(.Item("RecStatus")), FnDbText(.Item("ModifiedBy")), FnDbText(.Item("ModifiedDate")), "N")
                            End With
                            Return FnReply(XDoc, True, "", "")
                        Case Else
                            ' Case Else covers M, V, D, G, U and any other letter: the record must
                            ' exist, G needs status D, U needs status U, and the rest accept any
                            ' status.
                            If drRec Is Nothing Then Return FnReply(XDoc, False, "Validations", FnKeyText(StrKeys) & " does not exist")
                            If StrAction = "G" AndAlso FnDbText(drRec("RecStatus")) <> "D" Then
                                Return FnReply(XDoc, False, "Validations", "No draft of " & FnKeyText(StrKeys))
                            End If
                            If StrAction = "U" AndAlso FnDbText(drRec("RecStatus")) <> "U" Then
                                Return FnReply(XDoc, False, "Validations", FnKeyText(StrKeys) & " is not awaiting authorisation")
                            End If
                            ProcFillRecord(cnn, XDoc, StrKeys, drRec)
                            Return FnReply(XDoc, True, "", "")
                    End Select
                End Using
            Catch
                ' The connection is disposed by Using before the exception goes up unchanged.
                Throw
            End Try
        End Function

        '----------------------------------------------------------------------------------------------------------------------
        'FUNCTION      : FnSetToDB
        'PURPOSE       : Write path: F saves a draft, C confirms into unauthorised, A approves, R rejects, E executes,
        '                P prints (the report viewer shows the stored record). F and C arrive after the mode letter (NF, MC, GF ..):
        '                only the modes whose fields the pages open for entry (N add, M modify, G get draft) save, and with
        '                N the key must be free.
        '----------------------------------------------------------------------------------------------------------------------
        Public Function FnSetToDB(ByVal Xml As String, Optional ByVal AllowOverride As Boolean = False) As String()
            Try
                Dim XDoc As XmlDocument = FnLoadMessage(Xml)
                Dim StrTag As String = FnEntVar(XDoc, "evOprtnTag")
                Dim StrAction As String = Right(StrTag, 1)

                Select Case StrAction
                    ' F, C, A and R fall through to the checks below. E reports a Process reply
                    ' with no text and no database work. Any unlisted letter returns done without
                    ' change.
                    Case "F", "C", "A", "R"
                    Case "E"
                        Return FnReply(XDoc, True, "Process", "")
                    Case "P"
                        Return FnPrintRecord(XDoc)
                    Case Else
                        Return FnReply(XDoc, True, "", "")
                End Select

                ' The tag needs a mode letter before F or C: "NF", "MC" and "GF" pass, while "F"
                ' alone or "VF" is refused.
                If (StrAction = "F" Or StrAction = "C") AndAlso (StrTag.Length < 2 OrElse Not "NMG".Contains(Left(StrTag, 1))) Then
                    Return FnReply(XDoc, False, "Validations", "Add or fetch a record before saving it")
                End If
                Dim StrKeys() As String = FnKeyValues(XDoc)
                Dim StrMsg As String = FnCheckKeys(StrKeys)
                If StrMsg <> "" Then Return FnReply(XDoc, False, "Validations", StrMsg)
                Dim StrUser As String = FnEntVar(XDoc, "evUsrId")
                ' The timestamp is a string in the application's date format plus time, used for
                ' both the record and the ENTVARS.
                Dim StrDate As String = Format(Now, WELNONO.Global_asax.DateFormat & " HH:mm:ss")

                Using cnn As SqlClient.SqlConnection = WELNONO.Global_asax.FnGetConnection()
                    Dim drRec As DataRow = FnReadRecord(cnn, StrKeys)
                    Dim StrStatus As String
                    If StrAction = "F" Or StrAction = "C" Then
                        ' Only N insists the key is free; M and G overwrite the stored record.
                        If Left(StrTag, 1) = "N" AndAlso StrTag.Length > 1 AndAlso Not drRec Is Nothing Then
                            Return FnReply(XDoc, False, "Validations", FnKeyText(StrKeys) & " already exists")
                        End If
                        StrStatus = IIf(StrAction = "F", "D", "U")
                        If Not drRec Is Nothing Then
                            ' A save replaces the whole record: the stored version goes to
                            ' history, and then the record, its tables and all grid rows are
                            ' deleted before re-inserting, so grid RowNo values restart from 1.
                            ProcSaveHistory(cnn, StrKeys, drRec)
                            ProcDeleteRecord(cnn, StrKeys)
                        End If
                        ProcInsertRecord(cnn, XDoc, StrKeys, StrStatus, StrUser, StrDate)
                        StrMsg = IIf(StrAction = "F", " saved as draft", " confirmed and awaiting authorisation")
                    Else
                        If drRec Is Nothing Then Return FnReply(XDoc, False, "Validations", FnKeyText(StrKeys) & " does not exist")
                        ' A and R apply only to status U, so a draft cannot be approved without
                        ' first being confirmed.
                        If FnDbText(drRec("RecStatus")) <> "U" Then
                            Return FnReply(XDoc, False, "Validations", FnKeyText(StrKeys) & " is not awaiting authorisation")
                        End If
                        StrStatus = IIf(StrAction = "A", "A", "R")
                        ' Approve and reject change just the three status columns on the record
                        ' table; no history is written for them.
                        FnExecute(cnn, "UPDATE " & StrRecDbTable & " SET RecStatus = @RecStatus, ModifiedBy = @ModifiedBy, ModifiedDate = @ModifiedDate" & _
                                  FnKeyWhere(), FnKeyParams(StrKeys, "@RecStatus", StrStatus, "@ModifiedBy", StrUser, "@ModifiedDate", StrDate))
                        StrMsg = IIf(StrAction = "A", " approved", " rejected")
                    End If
                    ProcSetStatusVars(XDoc, StrStatus, StrUser, StrDate, "Y")
                    ' Example reply text: "PrdID P1, PrdChrgID C7 approved".
                    Return FnReply(XDoc, True, "Process", FnKeyText(StrKeys) & StrMsg)
                End Using
            Catch
                Throw
            End Try
        End Function

        '----------------------------------------------------------------------------------------------------------------------
        'FUNCTION      : FnDeleteFrmDB
        'PURPOSE       : Deletes the record with its tables and grid rows, keeping the deleted version as history
        '----------------------------------------------------------------------------------------------------------------------
        Public Function FnDeleteFrmDB(ByVal Xml As String, Optional ByVal AllowOverride As Boolean = False) As String()
            Try
                Dim XDoc As XmlDocument = FnLoadMessage(Xml)
                Dim StrKeys() As String = FnKeyValues(XDoc)
                Dim StrMsg As String = FnCheckKeys(StrKeys)
                If StrMsg <> "" Then Return FnReply(XDoc, False, "Validations", StrMsg)

                Using cnn As SqlClient.SqlConnection = WELNONO.Global_asax.FnGetConnection()
                    Dim drRec As DataRow = FnReadRecord(cnn, StrKeys)
                    If drRec Is Nothing Then Return FnReply(XDoc, False, "Validations", FnKeyText(StrKeys) & " does not exist")
                    ' The deleted version goes to history first, so an H fetch with the same key
                    ' can still show it.
                    ProcSaveHistory(cnn, StrKeys, drRec)
                    ProcDeleteRecord(cnn, StrKeys)
                    ' Status variables are cleared because the record is gone.
                    ProcSetStatusVars(XDoc, "", "", "", "")
                    Return FnReply(XDoc, True, "Process", FnKeyText(StrKeys) & " deleted")
                End Using
            Catch
                Throw
            End Try
        End Function

        '----------------------------------------------------------------------------------------------------------------------
        'FUNCTION      : FnGHUList
        'PURPOSE       : The rows of the Get Draft (G), Get Unauthorised (U) or History (H) list: the screen's drafts, its
        '                records awaiting authorisation, or the stored earlier versions of the record StrKeys names (of all
        '                records when a key is empty). <ROWS><ROW ID="HDU_PK_ID"><key fields/><RecStatus/><ModifiedBy/>
        '                <ModifiedDate/></ROW>..</ROWS>; the ID is the key (k1|k2..) or, for H, the version's HistId.
        '----------------------------------------------------------------------------------------------------------------------
        Public Function FnGHUList(ByVal StrAction As String, ByVal StrKeys() As String) As String
            Dim XRows As New XmlDocument
            Dim dtList As DataTable
            XRows.AppendChild(XRows.CreateElement("ROWS"))
            Using cnn As SqlClient.SqlConnection = WELNONO.Global_asax.FnGetConnection()
                If StrAction <> "H" Then
                    ' G lists status D; U and any other non-H letter list status U. The list is
                    ' ordered by the key columns.
                    dtList = FnSelect(cnn, "SELECT * FROM " & StrRecDbTable & " WHERE RecStatus = @RecStatus ORDER BY [" & _
                                      String.Join("], [", StrKeyCols) & "]", "@RecStatus", IIf(StrAction = "G", "D", "U"))
                Else
                    ' The key filter is added only when every key value is non-empty; otherwise
                    ' all history of the record table is listed.
                    dtList = FnSelect(cnn, "SELECT * FROM SAM_tRecHistory WHERE TableName = @TableName" & IIf(FnCheckKeys(StrKeys) = "", " AND KeyValue = @KeyValue", "") & _
                                      " ORDER BY HistId DESC", "@TableName", StrRecDbTable, "@KeyValue", String.Join("|", StrKeys))
                End If
            End Using
            For Each drRow As DataRow In dtList.Rows
                Dim XRow As XmlElement = XRows.CreateElement("ROW")
                Dim StrRowKeys() As String
                If StrAction = "H" Then
                    ' History rows take their key fields from the stored KeyValue and use HistId
                    ' as the ID, which FnFetchFrmDB later passes as @HistId.
                    StrRowKeys = FnDbText(drRow("KeyValue")).Split("|"c)
                    XRow.SetAttribute("ID", FnDbText(drRow("HistId")))
                Else
                    StrRowKeys = Array.ConvertAll(StrKeyCols, Function(k) FnDbText(drRow(k)))
                    ' The ID joins the key values, e.g. "P1|C7", which FnFetchFrmDB splits back
                    ' onto the key fields.
                    XRow.SetAttribute("ID", String.Join("|", StrRowKeys))
                End If
                ' Math.Min keeps a KeyValue with more or fewer parts than there are key fields
                ' from going out of range.
                For i As Integer = 0 To Math.Min(StrRowKeys.Length, StrKeyCols.Length) - 1
                    XRow.AppendChild(XRows.CreateElement(StrKeyCols(i))).InnerText = StrRowKeys(i)
                Next
                For Each StrCol As String In StrStatusCols
                    XRow.AppendChild(XRows.CreateElement(StrCol)).InnerText = FnDbText(drRow(StrCol))
                Next
                XRows.DocumentElement.AppendChild(XRow)
            Next
            Return XRows.OuterXml
        End Function

        ' The key fields of the screen's record, in order.
        Public ReadOnly Property KeyFields() As String()
            Get
                ' This is the instance's own array, not a copy; changing its elements changes the
                ' keys every later call uses.
                Return StrKeyCols
            End Get
        End Property

        Public Function FnInitPage(ByVal Xml As String, Optional ByVal AllowOverride As Boolean = False) As String()
            ' Reports done and echoes the request unchanged.
            Return New String() {"-1", Xml}
        End Function

        Public Function FnCallFrmUIEvent(ByVal Xml As String, ByVal CtlName As String, ByVal EventName As String, _
                                         Optional ByVal AllowOverride As Boolean = False) As String()
            Return New String() {"-1", Xml}
        End Function

        '----------------------------------------------------------------------------------------------------------------------
        'FUNCTION      : FnRtnListItem
        'PURPOSE       : The items of one drop-down list as DataSet XML, text column first, then value
        '----------------------------------------------------------------------------------------------------------------------
        Public Function FnRtnListItem(ByVal Purpose As String, ByVal Xml As String) As String
            Try
                Using cnn As SqlClient.SqlConnection = WELNONO.Global_asax.FnGetConnection()
                    Dim dsList As New DataSet
                    ' The table comes back named "Table", with its columns in this select order,
                    ' so the text comes first and the value second; a Purpose with no rows gives a
                    ' data set with no rows.
                    dsList.Tables.Add(FnSelect(cnn, "SELECT ItemText, ItemValue FROM SAM_tListItem WHERE Purpose = @Purpose ORDER BY SeqNo", _
                                               "@Purpose", Purpose))
                    Return dsList.GetXml()
                End Using
            Catch
                Throw
            End Try
        End Function

        '----------------------------------------------------------------------------------------------------------------------
        'FUNCTION      : FnPrintRecord
        'PURPOSE       : P: hands the stored record (the DETAIL a fetch gives) to the report viewer through the session and
        '                returns its address in TBLCONTROLDEF.URL, which the page opens
        '----------------------------------------------------------------------------------------------------------------------
        Private Function FnPrintRecord(ByVal XDoc As XmlDocument) As String()
            Dim StrKeys() As String = FnKeyValues(XDoc)
            Dim StrMsg As String = FnCheckKeys(StrKeys)
            If StrMsg <> "" Then Return FnReply(XDoc, False, "Validations", StrMsg)
            ' A blank message is filled so that the report shows the stored record, not the
            ' unsaved edits in the request.
            Dim XRpt As XmlDocument = FnLoadMessage("<MESSAGE><ENTVARS/><DETAIL/><ERRMSG/></MESSAGE>")
            Using cnn As SqlClient.SqlConnection = WELNONO.Global_asax.FnGetConnection()
                Dim drRec As DataRow = FnReadRecord(cnn, StrKeys)
                If drRec Is Nothing Then Return FnReply(XDoc, False, "Validations", FnKeyText(StrKeys) & " does not exist")
                ProcFillRecord(cnn, XRpt, StrKeys, drRec)
            End Using
            ' The report reads the record from the session, so this needs a current HTTP context
            ' with session state.
            HttpContext.Current.Session("TTReport") = FnDetail(XRpt).OuterXml
            ' The page opens whatever URL it finds on the TBLCONTROLDEF element.
            ProcSetField(FnTableElement(XDoc, "TBLCONTROLDEF"), "URL", "/Includes/TTReport.aspx")
            Return FnReply(XDoc, True, "", "")
        End Function

#End Region

#Region "Record Storage"

        Private Function FnReadRecord(ByVal cnn As SqlClient.SqlConnection, ByVal StrKeys() As String) As DataRow
            Dim dtRec As DataTable = FnSelect(cnn, "SELECT * FROM " & StrRecDbTable & FnKeyWhere(), FnKeyParams(StrKeys))
            ' No row means the key is free; when more than one row matches, only the first is
            ' used.
            If dtRec.Rows.Count = 0 Then Return Nothing
            Return dtRec.Rows(0)
        End Function

        ' Puts the stored record into the reply: its tables, its grids and its status variables.
        Private Sub ProcFillRecord(ByVal cnn As SqlClient.SqlConnection, ByVal XDoc As XmlDocument, ByVal StrKeys() As String, ByVal drRec As DataRow)
            ' Key columns stay in the record element, but the status columns are skipped here and
            ' sent as ENTVARS at the end.
            ProcSetTableRow(XDoc, StrRecTable, drRec, StrStatusCols)
            For Each StrTable() As String In LstTables
                Dim dtRow As DataTable = FnSelect(cnn, "SELECT * FROM " & StrTable(1) & FnKeyWhere(), FnKeyParams(StrKeys))
                ' Key columns are left out of the single-row tables; when no row is stored, the
                ' request's element for that table is left as it was.
                If dtRow.Rows.Count > 0 Then ProcSetTableRow(XDoc, StrTable(0), dtRow.Rows(0), StrKeyCols)
            Next
            For Each StrGrid() As String In LstGrids
                Dim dtRows As DataTable = FnSelect(cnn, "SELECT * FROM " & StrGrid(2) & FnKeyWhere() & " ORDER BY " & StrRowNoCol, FnKeyParams(StrKeys))
                Dim XRows As New XmlDocument
                XRows.AppendChild(XRows.CreateElement("ROWS"))
                For Each drRow As DataRow In dtRows.Rows
                    Dim XRow As XmlElement = XRows.CreateElement("ROW")
                    For Each dcCol As DataColumn In dtRows.Columns
                        ' Key columns, RowNo and nulls are dropped, so each ROW holds only the
                        ' grid's own cells, in the shape Grid renders.
                        If Not FnIsIn(dcCol.ColumnName, StrKeyCols) AndAlso dcCol.ColumnName <> StrRowNoCol AndAlso Not IsDBNull(drRow(dcCol)) Then
                            XRow.AppendChild(XRows.CreateElement(dcCol.ColumnName)).InnerText = FnDbText(drRow(dcCol))
                        End If
                    Next
                    XRows.DocumentElement.AppendChild(XRow)
                Next
                Dim XHolder As XmlElement = FnTableElement(XDoc, StrGrid(1))
                ProcSetField(XHolder, StrGrid(0) & "_GrdXml", XRows.OuterXml)
                ' Totals and deleted rows are reset and the count is set from the stored rows, so
                ' the page starts the grid from the stored state.
                ProcSetField(XHolder, StrGrid(0) & "_TotXml", "")
                ProcSetField(XHolder, StrGrid(0) & "_DelRows", "")
                ProcSetField(XHolder, StrGrid(0) & "_GridRecCnt", dtRows.Rows.Count.ToString)
            Next
            ProcSetStatusVars(XDoc, FnDbText(drRec("RecStatus")), FnDbText(drRec("ModifiedBy")), FnDbText(drRec("ModifiedDate")), "Y")
        End Sub

        ' Writes the record from the request: its tables under the key, and each grid's rows numbered from 1.
        Private Sub ProcInsertRecord(ByVal cnn As SqlClient.SqlConnection, ByVal XDoc As XmlDocument, ByVal StrKeys() As String, _
                                     ByVal StrStatus As String, ByVal StrUser As String, ByVal StrDate As String)
            Dim DicValues As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            ' Status values go in through DicValues, so they win over same-named fields sent in
            ' the request.
            DicValues("RecStatus") = StrStatus
            DicValues("ModifiedBy") = StrUser
            DicValues("ModifiedDate") = StrDate
            ProcInsertRow(cnn, StrRecDbTable, FnTableElement(XDoc, StrRecTable), StrKeys, DicValues)
            For Each StrTable() As String In LstTables
                ' An empty dictionary means each single-row table gets the key plus whatever
                ' fields the request carries.
                ProcInsertRow(cnn, StrTable(1), FnTableElement(XDoc, StrTable(0)), StrKeys, New Dictionary(Of String, String))
            Next
            For Each StrGrid() As String In LstGrids
                Dim XHolder As XmlElement = FnTableElement(XDoc, StrGrid(1))
                Dim XField As XmlNode = XHolder.SelectSingleNode(StrGrid(0) & "_GrdXml")
                ' A grid with no _GrdXml field in the request stores no rows.
                If Not XField Is Nothing Then
                    Dim IntRowNo As Integer = 0
                    For Each XRow As XmlElement In WELNONO.Grid.FnRows(XField.InnerText)
                        ' Rows are numbered 1..n in posted order. Rows in _DelRows are not
                        ' inserted; the old rows were already removed by ProcDeleteRecord.
                        IntRowNo += 1
                        Dim DicRowNo As New Dictionary(Of String, String)
                        DicRowNo(StrRowNoCol) = IntRowNo.ToString
                        ProcInsertRow(cnn, StrGrid(2), XRow, StrKeys, DicRowNo)
                    Next
                End If
            Next
        End Sub

        ' One INSERT into StrDbTable: key columns from StrKeys, then DicValues, then the children of XRow by column name.
        Private Sub ProcInsertRow(ByVal cnn As SqlClient.SqlConnection, ByVal StrDbTable As String, ByVal XRow As XmlElement, _
                                  ByVal StrKeys() As String, ByVal DicValues As Dictionary(Of String, String))
            Dim StrCols As New List(Of String)
            Dim LstParams As New List(Of Object)
            ' Every column of the table is listed from the cached schema, so any column without a
            ' value is inserted as NULL.
            For Each dcCol As DataColumn In FnDbColumns(cnn, StrDbTable).Columns
                Dim StrName As String = dcCol.ColumnName
                Dim ObjValue As Object = DBNull.Value
                ' The order is the key value first, then DicValues, then the same-named element of
                ' XRow, with names compared without case.
                Dim IntKey As Integer = Array.FindIndex(StrKeyCols, Function(k) String.Equals(k, StrName, StringComparison.OrdinalIgnoreCase))
                If IntKey >= 0 Then
                    ObjValue = StrKeys(IntKey)
                ElseIf DicValues.ContainsKey(StrName) Then
                    ObjValue = DicValues(StrName)
                Else
                    Dim XField As XmlNode = XRow.SelectSingleNode(StrName)
                    ' Empty text becomes NULL for non-string columns and "" for string columns: an
                    ' empty decimal cell gives NULL, while an empty text cell gives "".
                    If Not XField Is Nothing AndAlso (XField.InnerText <> "" OrElse dcCol.DataType Is GetType(String)) Then ObjValue = XField.InnerText
                End If
                StrCols.Add("[" & StrName & "]")
                ' Parameters are named @P1..@Pn in column order and listed as name and value in
                ' turn, the layout FnCommand reads.
                LstParams.Add("@P" & StrCols.Count)
                LstParams.Add(ObjValue)
            Next
            Dim StrParamNames As New List(Of String)
            For i As Integer = 1 To StrCols.Count
                ' The names are rebuilt in the same order, so VALUES lines up with the column
                ' list.
                StrParamNames.Add("@P" & i)
            Next
            FnExecute(cnn, "INSERT INTO " & StrDbTable & " (" & String.Join(", ", StrCols) & ") VALUES (" & String.Join(", ", StrParamNames) & ")", _
                      LstParams.ToArray)
        End Sub

        Private Sub ProcDeleteRecord(ByVal cnn As SqlClient.SqlConnection, ByVal StrKeys() As String)
            ' Grid rows and single-row tables go first and the record row last, all by the same
            ' key condition.
            For Each StrGrid() As String In LstGrids
                FnExecute(cnn, "DELETE FROM " & StrGrid(2) & FnKeyWhere(), FnKeyParams(StrKeys))
            Next
            For Each StrTable() As String In LstTables
                FnExecute(cnn, "DELETE FROM " & StrTable(1) & FnKeyWhere(), FnKeyParams(StrKeys))
            Next
            FnExecute(cnn, "DELETE FROM " & StrRecDbTable & FnKeyWhere(), FnKeyParams(StrKeys))
        End Sub

        ' Keeps the stored version of the record (as the DETAIL a fetch would give) before it is replaced or deleted.
        Private Sub ProcSaveHistory(ByVal cnn As SqlClient.SqlConnection, ByVal StrKeys() As String, ByVal drRec As DataRow)
            Dim XHist As XmlDocument = FnLoadMessage("<MESSAGE><ENTVARS/><DETAIL/><ERRMSG/></MESSAGE>")
            ' The stored snapshot has the same DETAIL shape that an H fetch replays, including
            ' grid XML on the holder elements.
            ProcFillRecord(cnn, XHist, StrKeys, drRec)
            ' The history row keeps the replaced row's own status, user and date, with KeyValue as
            ' the joined key, e.g. "P1|C7".
            FnExecute(cnn, "INSERT INTO SAM_tRecHistory (TableName, KeyValue, RecStatus, ModifiedBy, ModifiedDate, HistDetail)" & _
                      " VALUES (@TableName, @KeyValue, @RecStatus, @ModifiedBy, @ModifiedDate, @HistDetail)", _
                      "@TableName", StrRecDbTable, "@KeyValue", String.Join("|", StrKeys), "@RecStatus", drRec("RecStatus"), _
                      "@ModifiedBy", drRec("ModifiedBy"), "@ModifiedDate", drRec("ModifiedDate"), "@HistDetail", FnDetail(XHist).OuterXml)
        End Sub

#End Region

#Region "Message Handling"

        Private Function FnLoadMessage(ByVal Xml As String) As XmlDocument
            Dim XDoc As New XmlDocument
            ' Malformed XML throws here and reaches the caller through the public method's
            ' rethrow.
            XDoc.LoadXml(Xml)
            Return XDoc
        End Function

        Private Function FnEntVar(ByVal XDoc As XmlDocument, ByVal StrName As String) As String
            For Each XEntVar As XmlElement In XDoc.DocumentElement.SelectNodes("ENTVARS/ENTVAR")
                ' The first ENTVAR with a matching NAME wins; an absent variable reads as "".
                If XEntVar.GetAttribute("NAME") = StrName Then Return XEntVar.InnerText
            Next
            Return ""
        End Function

        Private Sub ProcSetEntVar(ByVal XDoc As XmlDocument, ByVal StrName As String, ByVal StrValue As String)
            Dim XEntVars As XmlNode = XDoc.DocumentElement.SelectSingleNode("ENTVARS")
            ' ENTVARS is created at the front when absent; an existing variable is updated in
            ' place, and a new one is appended.
            If XEntVars Is Nothing Then XEntVars = XDoc.DocumentElement.PrependChild(XDoc.CreateElement("ENTVARS"))
            For Each XEntVar As XmlElement In XEntVars.SelectNodes("ENTVAR")
                If XEntVar.GetAttribute("NAME") = StrName Then
                    XEntVar.InnerText = StrValue
                    Return
                End If
            Next
            Dim XNew As XmlElement = XDoc.CreateElement("ENTVAR")
            XNew.SetAttribute("NAME", StrName)
            XNew.InnerText = StrValue
            XEntVars.AppendChild(XNew)
        End Sub

        Private Sub ProcSetStatusVars(ByVal XDoc As XmlDocument, ByVal StrStatus As String, ByVal StrBy As String, _
                                      ByVal StrDate As String, ByVal StrModified As String)
            ProcSetEntVar(XDoc, "evRecStatus", StrStatus)
            ProcSetEntVar(XDoc, "evModifiedBy", StrBy)
            ProcSetEntVar(XDoc, "evModifiedDate", StrDate)
            ProcSetEntVar(XDoc, "evRecModifiedStatus", StrModified)
        End Sub

        Private Function FnDetail(ByVal XDoc As XmlDocument) As XmlElement
            Dim XDetail As XmlElement = XDoc.DocumentElement.SelectSingleNode("DETAIL")
            ' DETAIL is created when absent, so callers always get an element to write into.
            If XDetail Is Nothing Then XDetail = XDoc.DocumentElement.AppendChild(XDoc.CreateElement("DETAIL"))
            Return XDetail
        End Function

        ' The (first) row element of a DETAIL table, added when the request has none.
        Private Function FnTableElement(ByVal XDoc As XmlDocument, ByVal StrTable As String) As XmlElement
            Dim XDetail As XmlElement = FnDetail(XDoc)
            Dim XTable As XmlElement = XDetail.SelectSingleNode(StrTable)
            ' Only the first element with that name is used; an absent one is appended, so fetches
            ' always return every configured table.
            If XTable Is Nothing Then XTable = XDetail.AppendChild(XDoc.CreateElement(StrTable))
            Return XTable
        End Function

        Private Sub ProcSetField(ByVal XRow As XmlElement, ByVal StrName As String, ByVal StrValue As String)
            Dim XField As XmlNode = XRow.SelectSingleNode(StrName)
            ' The first same-named child is overwritten, or a new one is appended; StrName serves
            ' both as XPath and as element name.
            If XField Is Nothing Then XField = XRow.AppendChild(XRow.OwnerDocument.CreateElement(StrName))
            XField.InnerText = StrValue
        End Sub

        ' Replaces a DETAIL table row with the stored row, leaving out StrSkipCols and empty columns.
        Private Sub ProcSetTableRow(ByVal XDoc As XmlDocument, ByVal StrTable As String, ByVal drRow As DataRow, ByVal StrSkipCols() As String)
            Dim XTable As XmlElement = FnTableElement(XDoc, StrTable)
            ' RemoveAll also drops the element's attributes, so the element ends up holding only
            ' the stored columns.
            XTable.RemoveAll()
            For Each dcCol As DataColumn In drRow.Table.Columns
                If Not FnIsIn(dcCol.ColumnName, StrSkipCols) AndAlso Not IsDBNull(drRow(dcCol)) Then
                    ProcSetField(XTable, dcCol.ColumnName, FnDbText(drRow(dcCol)))
                End If
            Next
        End Sub

        Private Function FnKeyValues(ByVal XDoc As XmlDocument) As String()
            Dim XTable As XmlElement = FnTableElement(XDoc, StrRecTable)
            Dim StrKeys(StrKeyCols.Length - 1) As String
            For i As Integer = 0 To StrKeyCols.Length - 1
                Dim XField As XmlNode = XTable.SelectSingleNode(StrKeyCols(i))
                ' Values are trimmed, and an absent field gives "", which FnCheckKeys then
                ' reports.
                If XField Is Nothing Then StrKeys(i) = "" Else StrKeys(i) = XField.InnerText.Trim
            Next
            Return StrKeys
        End Function

        Private Function FnCheckKeys(ByVal StrKeys() As String) As String
            For i As Integer = 0 To StrKeys.Length - 1
                ' The first empty key is named: with keys {PrdID, PrdChrgID} and values {"P1", ""}
                ' this gives "PrdChrgID is required".
                If StrKeys(i) = "" Then Return StrKeyCols(i) & " is required"
            Next
            Return ""
        End Function

        ' "PrdID X, PrdChrgID Y" for messages (no quotes, no line breaks)
        Private Function FnKeyText(ByVal StrKeys() As String) As String
            Dim LstText As New List(Of String)
            For i As Integer = 0 To StrKeys.Length - 1
                LstText.Add(StrKeyCols(i) & " " & StrKeys(i))
            Next
            ' For one key the text is just "BrId 12".
            Return String.Join(", ", LstText)
        End Function

        ' The reply: (0) "-1" when done; (1) the message with StrText under ERRMSG/StrMsgType/MSGVALUE, without the
        ' characters the pages cannot take there (they inline it into script and read it back as XML after UCase).
        Private Function FnReply(ByVal XDoc As XmlDocument, ByVal blnDone As Boolean, ByVal StrMsgType As String, ByVal StrText As String) As String()
            Dim XErr As XmlNode = XDoc.DocumentElement.SelectSingleNode("ERRMSG")
            If XErr Is Nothing Then XErr = XDoc.DocumentElement.AppendChild(XDoc.CreateElement("ERRMSG"))
            XErr.RemoveAll()
            If StrMsgType <> "" Then
                ' Example of the cleaning: "O'Brien <A&B>" becomes "OBrien  A B ". An empty
                ' StrMsgType leaves ERRMSG empty.
                XErr.AppendChild(XDoc.CreateElement(StrMsgType)).AppendChild(XDoc.CreateElement("MSGVALUE")).InnerText = _
                    StrText.Replace("'", "").Replace("&", " ").Replace("<", " ").Replace(">", " ").Replace(vbCr, " ").Replace(vbLf, " ")
            End If
            ' "0" marks a refusal, and the message XML is returned either way.
            Return New String() {IIf(blnDone, "-1", "0"), XDoc.OuterXml}
        End Function

#End Region

#Region "Data Access"

        Private Function FnKeyWhere() As String
            Dim LstConds As New List(Of String)
            For i As Integer = 0 To StrKeyCols.Length - 1
                ' With keys {PrdID, PrdChrgID} this gives " WHERE [PrdID] = @K0 AND [PrdChrgID] =
                ' @K1", and FnKeyParams uses the same @K numbering.
                LstConds.Add("[" & StrKeyCols(i) & "] = @K" & i)
            Next
            Return " WHERE " & String.Join(" AND ", LstConds)
        End Function

        ' The key parameters @K0.. followed by ObjMore (name, value, name, value ..).
        Private Function FnKeyParams(ByVal StrKeys() As String, ByVal ParamArray ObjMore() As Object) As Object()
            Dim LstParams As New List(Of Object)
            For i As Integer = 0 To StrKeys.Length - 1
                LstParams.Add("@K" & i)
                LstParams.Add(StrKeys(i))
            Next
            ' The result is, for example, {"@K0", "P1", "@K1", "C7", "@RecStatus", "A", ..}, with
            ' the keys always first.
            LstParams.AddRange(ObjMore)
            Return LstParams.ToArray
        End Function

        Private Function FnCommand(ByVal cnn As SqlClient.SqlConnection, ByVal StrSql As String, ByVal ObjParams() As Object) As SqlClient.SqlCommand
            Dim cmd As New SqlClient.SqlCommand(StrSql, cnn)
            ' Items are read in name and value pairs; a trailing unpaired item is ignored, and
            ' Nothing is sent as DBNull.
            For i As Integer = 0 To ObjParams.Length - 2 Step 2
                Dim ObjValue As Object = ObjParams(i + 1)
                If ObjValue Is Nothing Then ObjValue = DBNull.Value
                ' AddWithValue takes the SQL type from the .NET value, so the key strings are sent
                ' as text.
                cmd.Parameters.AddWithValue(CStr(ObjParams(i)), ObjValue)
            Next
            Return cmd
        End Function

        Private Function FnSelect(ByVal cnn As SqlClient.SqlConnection, ByVal StrSql As String, ByVal ParamArray ObjParams() As Object) As DataTable
            ' The table is always named "Table", and FnRtnListItem's DataSet XML shows that name.
            Dim dtResult As New DataTable("Table")
            Using cmd As SqlClient.SqlCommand = FnCommand(cnn, StrSql, ObjParams)
                Using rdr As SqlClient.SqlDataReader = cmd.ExecuteReader()
                    dtResult.Load(rdr)
                End Using
            End Using
            Return dtResult
        End Function

        Private Function FnExecute(ByVal cnn As SqlClient.SqlConnection, ByVal StrSql As String, ByVal ParamArray ObjParams() As Object) As Integer
            Using cmd As SqlClient.SqlCommand = FnCommand(cnn, StrSql, ObjParams)
                Return cmd.ExecuteNonQuery()
            End Using
        End Function

        ' The columns (names and types) of a database table, read once.
        Private Function FnDbColumns(ByVal cnn As SqlClient.SqlConnection, ByVal StrDbTable As String) As DataTable
            SyncLock DicColumns
                If Not DicColumns.ContainsKey(StrDbTable) Then
                    ' WHERE 1 = 0 returns no rows but gives the column names and types; the first
                    ' caller's connection reads them while the lock is held.
                    DicColumns(StrDbTable) = FnSelect(cnn, "SELECT * FROM " & StrDbTable & " WHERE 1 = 0")
                End If
                Return DicColumns(StrDbTable)
            End SyncLock
        End Function

        Private Function FnDbText(ByVal ObjValue As Object) As String
            If ObjValue Is Nothing OrElse IsDBNull(ObjValue) Then Return ""
            ' The invariant culture keeps dates and numbers in one format, whatever the thread
            ' culture.
            Return Convert.ToString(ObjValue, Globalization.CultureInfo.InvariantCulture)
        End Function

        Private Function FnIsIn(ByVal StrName As String, ByVal StrList() As String) As Boolean
            ' Matching ignores case, as SQL Server column names usually do.
            Return Array.Exists(StrList, Function(s) String.Equals(s, StrName, StringComparison.OrdinalIgnoreCase))
        End Function

#End Region

    End Class

End Namespace
