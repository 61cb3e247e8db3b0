' The message between page and object manager, and one object manager against the database.
Public Class OMTests

    ''' <summary>
    ''' Each test below uses this single instance to turn entity variables and a DataSet into one
    ''' message string and to read a reply string back into them.
    ''' </summary>
    Private ReadOnly objXmlMsg As New WELNONOFRW.FRW.TTXMLMessage.clsXMLMessage

    ''' <summary>
    ''' Turns a flat list of name/value pairs into one Collection per pair, keyed "NAME" and
    ''' "INNERTEXT". Six strings give three collections at indexes 0 to 2; an odd trailing name is
    ''' dropped by the integer division.
    ''' </summary>
    Private Shared Function FnEntVars(ByVal ParamArray StrPairs() As String) As Collection()
        Dim ColnEntVar(StrPairs.Length \ 2 - 1) As Collection
        For i As Integer = 0 To ColnEntVar.Length - 1
            ColnEntVar(i) = New Collection()
            ColnEntVar(i).Add(StrPairs(2 * i + 1), "INNERTEXT")
            ColnEntVar(i).Add(StrPairs(2 * i), "NAME")
        Next
        Return ColnEntVar
    End Function

    ''' <summary>
    ''' First throws if no collection carries StrName, so a missing entity variable fails the test
    ''' rather than returning Nothing.
    ''' </summary>
    Private Shared Function FnColValue(ByVal ColnEntVar() As Collection, ByVal StrName As String) As String
        Return ColnEntVar.First(Function(c) c("NAME") = StrName)("INNERTEXT")
    End Function

    ' The DETAIL dataset of the sequence screen, as its page builds it: one row per table.
    Private Shared Function FnSeqDataset(ByVal StrPurpose As String, ByVal StrGridXml As String) As DataSet
        Dim dsFlds As New DataSet("DETAIL")
        With dsFlds.Tables.Add("SAM_tSeqInitial").Columns
            .Add("Purpose", GetType(String))
            .Add("Location", GetType(String))
            .Add("InitialVal", GetType(Double))
        End With
        ' Row values follow column order: Purpose, then Location "HO", then InitialVal 5.5. The
        ' Double column lets the round trip check that the numeric type survives.
        dsFlds.Tables("SAM_tSeqInitial").Rows.Add(StrPurpose, "HO", 5.5)
        With dsFlds.Tables.Add("TBLCONTROL").Columns
            .Add("GRDItems_GrdXml", GetType(String))
            .Add("GRDItems_GridRecCnt", GetType(Integer))
        End With
        ' The record count starts at 0, so any other count read back later must come from the
        ' reply.
        dsFlds.Tables("TBLCONTROL").Rows.Add(StrGridXml, 0)
        dsFlds.Tables.Add("TBLOMTASK").Columns.Add("CTLID", GetType(String))
        dsFlds.Tables("TBLOMTASK").Rows.Add("TXTPurpose")
        dsFlds.Tables("TBLOMTASK").Rows.Add("TXTLocation")
        Return dsFlds
    End Function

    <Fact>
    Public Sub MessageRoundTripKeepsEntVarsTablesTypesAndErrMsg()
        ' The "&amp;" in the grid XML checks that escaped text inside a column survives being
        ' embedded and read back unchanged.
        Dim dsFlds As DataSet = FnSeqDataset("INV", "<ROWS><ROW><Location>A&amp;B</Location></ROW></ROWS>")
        ' The schema of the sending dataset is handed to the reader, which lets the Integer column
        ' come back as Integer.
        Dim StrSchema As String = dsFlds.GetXmlSchema()
        Dim ColnEntVar() As Collection = FnEntVars("evUsrId", "admin", "evOprtnTag", "Z", "evRecStatus", "")
        Dim StrXml As String = objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, "<ERRMSG><Validations><MSGVALUE>a &lt; b</MSGVALUE></Validations></ERRMSG>")
        ' Rewriting the serialized evOprtnTag value proves that the read side takes values from
        ' the XML and not from the collections it is given.
        StrXml = StrXml.Replace(">Z<", ">NF<")

        ' evOther is not in the message, and the test expects it to keep "kept"; evUsrId and
        ' evOprtnTag start empty so their filled values must come from the XML.
        Dim ColnBack() As Collection = FnEntVars("evUsrId", "", "evOprtnTag", "", "evOther", "kept")
        Dim dsBack As DataSet = Nothing
        Dim StrErr As String = Nothing
        Assert.True(objXmlMsg.FuncGetXMLString(StrXml, ColnBack, dsBack, StrErr, StrSchema))

        Assert.Equal("admin", FnColValue(ColnBack, "evUsrId"))
        Assert.Equal("NF", FnColValue(ColnBack, "evOprtnTag"))
        Assert.Equal("kept", FnColValue(ColnBack, "evOther"))
        Assert.Equal("DETAIL", dsBack.DataSetName)
        Assert.Equal(5.5, dsBack.Tables("SAM_tSeqInitial").Rows(0)("InitialVal"))
        Assert.Equal(GetType(Integer), dsBack.Tables("TBLCONTROL").Columns("GRDItems_GridRecCnt").DataType)
        Assert.Equal(dsFlds.Tables("TBLCONTROL").Rows(0)("GRDItems_GrdXml"), dsBack.Tables("TBLCONTROL").Rows(0)("GRDItems_GrdXml"))
        Assert.Equal(2, dsBack.Tables("TBLOMTASK").Rows.Count)
        Assert.Equal("<ERRMSG><Validations><MSGVALUE>a &lt; b</MSGVALUE></Validations></ERRMSG>", StrErr)

        ' No ERRMSG in the reply still gives a well-formed empty one.
        objXmlMsg.FuncGetXMLString("<MESSAGE><ENTVARS /></MESSAGE>", ColnBack, dsBack, StrErr, StrSchema)
        Assert.Equal("<ERRMSG></ERRMSG>", StrErr)
    End Sub

    <Fact>
    Public Sub SequenceScreenSavesFetchesAuthorisesAndDeletes()
        ' Falls back to a local database when WELNONO_SQL is unset. The shared connection string
        ' is set before the object manager is created.
        Dim StrSql As String = Environment.GetEnvironmentVariable("WELNONO_SQL")
        If String.IsNullOrEmpty(StrSql) Then StrSql = "Data Source=127.0.0.1,14330;Initial Catalog=WELNONO;User ID=sa;Password=sa"
        SysAdmin.clsGeneral.SQL_CONNECTION_STRING = StrSql

        Dim objOMan As New WELNONO.SAM.OM.OM_SAMSequenceCreator
        ' A fresh Purpose key on each run keeps repeated runs from colliding on "already exists".
        Dim StrKey As String = "T" & Guid.NewGuid.ToString("N").Substring(0, 12)
        Dim StrGrid As String = "<ROWS><ROW><Location>HO</Location><CurrentVal>7</CurrentVal></ROW><ROW><Location>BR1</Location></ROW></ROWS>"
        Dim dsFlds As DataSet = FnSeqDataset(StrKey, StrGrid)
        Dim StrSchema As String = dsFlds.GetXmlSchema()
        Dim ColnEntVar() As Collection = FnEntVars("evUsrId", "admin", "evOprtnTag", "", "evRecStatus", "", "evModifiedBy", "")
        Dim StrErr As String = ""

        ' Sets evOprtnTag (collection index 1) to StrTag, serializes the current state, and runs
        ' the object manager. It then reads reply element 1 back into the same collections,
        ' dataset and StrErr, and returns element 0. dsFlds is captured as a variable, so
        ' reassigning it later changes what FnCall sends.
        Dim FnCall = Function(StrTag As String, FnOM As Func(Of String, String())) As String
                         ColnEntVar(1).Remove("INNERTEXT")
                         ColnEntVar(1).Add(StrTag, "INNERTEXT")
                         Dim StrRes() As String = FnOM(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, "<ERRMSG></ERRMSG>"))
                         objXmlMsg.FuncGetXMLString(StrRes(1), ColnEntVar, dsFlds, StrErr, StrSchema)
                         Return StrRes(0)
                     End Function
        Dim FnFetch As Func(Of String, String()) = Function(x) objOMan.FnFetchFrmDB(x)
        Dim FnSave As Func(Of String, String()) = Function(x) objOMan.FnSetToDB(x, False)
        Dim FnDelete As Func(Of String, String()) = Function(x) objOMan.FnDeleteFrmDB(x)

        ' The expected results are "-1" for a first save and something else for the duplicate
        ' save, and that rejection puts "already exists" in StrErr.
        Assert.Equal("-1", FnCall("N", FnFetch))
        Assert.Equal("-1", FnCall("NF", FnSave))
        Assert.Contains("<Process>", StrErr)
        Assert.NotEqual("-1", FnCall("NF", FnSave))
        Assert.Contains("already exists", StrErr)
        Assert.NotEqual("-1", FnCall("N", FnFetch))
        Assert.NotEqual("-1", FnCall("U", FnFetch))

        ' A blank grid and a null Location mean that HO, the two-row grid and the count of 2 seen
        ' after the "M" fetch can only have come from the database.
        dsFlds = FnSeqDataset(StrKey, "")
        dsFlds.Tables("SAM_tSeqInitial").Rows(0)("Location") = DBNull.Value
        Assert.Equal("-1", FnCall("M", FnFetch))
        Assert.Equal("D", FnColValue(ColnEntVar, "evRecStatus"))
        Assert.Equal("admin", FnColValue(ColnEntVar, "evModifiedBy"))
        Assert.Equal("HO", dsFlds.Tables("SAM_tSeqInitial").Rows(0)("Location"))
        Assert.Equal(5.5, dsFlds.Tables("SAM_tSeqInitial").Rows(0)("InitialVal"))
        Assert.Equal(2, dsFlds.Tables("TBLCONTROL").Rows(0)("GRDItems_GridRecCnt"))
        Assert.Equal(StrGrid, dsFlds.Tables("TBLCONTROL").Rows(0)("GRDItems_GrdXml"))

        ' The sequence that follows checks several things: after "MC" saves BR2, a "U" fetch shows
        ' it and "A" sets the status to A. An "H" fetch then shows HO again with status D.
        Assert.NotEqual("-1", FnCall("A", FnSave))
        dsFlds.Tables("SAM_tSeqInitial").Rows(0)("Location") = "BR2"
        Assert.Equal("-1", FnCall("MC", FnSave))
        Assert.Equal("-1", FnCall("U", FnFetch))
        Assert.Equal("BR2", dsFlds.Tables("SAM_tSeqInitial").Rows(0)("Location"))
        Assert.Equal("-1", FnCall("A", FnSave))
        Assert.Equal("A", FnColValue(ColnEntVar, "evRecStatus"))
        Assert.Equal("-1", FnCall("H", FnFetch))
        Assert.Equal("HO", dsFlds.Tables("SAM_tSeqInitial").Rows(0)("Location"))
        Assert.Equal("D", FnColValue(ColnEntVar, "evRecStatus"))

        ' After a delete, fetching the key reports "does not exist" and a second delete is
        ' refused.
        Assert.Equal("-1", FnCall("D", FnDelete))
        Assert.NotEqual("-1", FnCall("M", FnFetch))
        Assert.Contains("<Validations><MSGVALUE>Purpose " & StrKey & " does not exist</MSGVALUE>", StrErr)
        Assert.NotEqual("-1", FnCall("D", FnDelete))

        ' A Purpose made only of a space is rejected as required.
        dsFlds.Tables("SAM_tSeqInitial").Rows(0)("Purpose") = " "
        Assert.NotEqual("-1", FnCall("NF", FnSave))
        Assert.Contains("Purpose is required", StrErr)

        Dim dsList As New DataSet
        ' The list XML is loaded as a DataSet. The test expects three rows whose first has the
        ' text in column 0 and the code in column 1.
        dsList.ReadXml(New IO.StringReader(objOMan.FnRtnListItem("LEAVEREASON", "")))
        Assert.Equal(3, dsList.Tables(0).Rows.Count)
        Assert.Equal("Annual leave", dsList.Tables(0).Rows(0)(0))
        Assert.Equal("AL", dsList.Tables(0).Rows(0)(1))
    End Sub

End Class
