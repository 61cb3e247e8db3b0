''' <summary>
''' The branch entity, business operations, charge operation link and receipt marking screens driven through the
''' running host (start.sh) as a browser does: add with grid rows, fetch, modify, view, delete, the authorisation
''' letters, the Get It jump, and the refusals of their object managers.
''' </summary>
Public Class ScreenEntityTests

    Private Const StrBranchAdd As String = "/UL_BranchEntity_Add.aspx?ACR=NMDVFCARLZPHGUE&MID=BRENT&SCR=BRENT&MPT=SAM%3EBranch+Entity"
    Private Const StrBusOprAdd As String = "/UL_BusinessOperationsEntity_Add.aspx?ACR=NMDVFCARLZPHGUE&MID=BOENT&SCR=BOENT&MPT=SAM%3EBusiness+Operations"
    Private Const StrChrgAdd As String = "/UL_ChrgBOLnk_Add.aspx?ACR=NMDVFCARLZPHGUE&MID=CHGBO&SCR=CHGBO&MPT=SAM%3ECharge+Operation+Link"
    Private Const StrMarkAdd As String = "/UL_FMarking_Add.aspx?ACR=NMDVFCARLZPHGUE&MID=FMARK&SCR=FMARK&MPT=SAM%3EF+Marking"

    Private Shared Function FnOpen(ByVal StrPage As String) As HttpSession
        Dim objSession As New HttpSession()
        objSession.GetPage("/UI_login.aspx")
        objSession.Submit("btnLogin", New Dictionary(Of String, String) From {{"txtUserId", "admin"}, {"txtPassword", "admin"}})
        objSession.GetPage(StrPage)
        Return objSession
    End Function

    Private Shared Function FnKey(ByVal StrPrefix As String) As String
        Return StrPrefix & DateTime.Now.Ticks.ToString().Substring(7)
    End Function

    Private Shared Function FnRows(ByVal ParamArray StrRows() As String) As String
        Return "<ROWS>" & String.Concat(StrRows.Select(Function(r) "<ROW>" & r & "</ROW>")) & "</ROWS>"
    End Function

    ' Presses a letter and checks the message the page shows (Nothing: none), then closes it.
    Private Shared Sub ProcAct(ByVal objSession As HttpSession, ByVal StrLetter As String, ByVal StrMsg As String, _
                               Optional ByVal dicValues As Dictionary(Of String, String) = Nothing)
        objSession.Toolbar(StrLetter, dicValues)
        If StrMsg Is Nothing Then
            Assert.Null(objSession.MessageText())
        Else
            Assert.Contains(StrMsg, objSession.MessageText())
            objSession.AnswerMessage()
        End If
    End Sub

    <Fact>
    Public Sub BranchEntity_AddFetchModifyViewDelete()
        Dim objSession As HttpSession = FnOpen(StrBranchAdd)
        Dim dicKey As New Dictionary(Of String, String) From {{"TXTBrId", FnKey("B")}}
        Assert.Contains(">Extension counter</option>", objSession.Html)

        ProcAct(objSession, "N", Nothing, dicKey)
        ProcAct(objSession, "C", "confirmed", New Dictionary(Of String, String) From {
            {"TXTBrName", "Main Street"}, {"TXTBrManager", "R. Iyer"}, {"CBOBrType", "BR"}, {"CBOBrLCy", "INR"},
            {"TTDDtofBegin", "01/04/2020"}, {"Hdnxml", "12 Main Street"}})

        objSession.Toolbar("Z")
        ProcAct(objSession, "M", Nothing, dicKey)
        Assert.Equal("Main Street", objSession.FieldValue("TXTBrName"))
        Assert.Equal("BR", objSession.FieldValue("CBOBrType"))
        Assert.Equal("INR", objSession.FieldValue("CBOBrLCy"))
        Assert.Equal("01/04/2020", objSession.FieldValue("TTDDtofBegin"))
        Assert.Equal("12 Main Street", objSession.FieldValue("Hdnxml"))
        ProcAct(objSession, "F", "draft", New Dictionary(Of String, String) From {{"TXTBrName", "Main Street East"}})

        ' V opens the view page over the same class; Z there returns to an empty entry page.
        objSession.Toolbar("Z")
        ProcAct(objSession, "V", Nothing, dicKey)
        Assert.Contains("UL_BranchEntity_View.aspx", objSession.Url)
        Assert.Equal("Main Street East", objSession.FieldValue("TXTBrName"))
        objSession.Toolbar("Z")
        Assert.Contains("UL_BranchEntity_Add.aspx", objSession.Url)
        Assert.Equal("", objSession.FieldValue("TXTBrName"))

        ProcAct(objSession, "D", "deleted", dicKey)
        objSession.Toolbar("Z")
        ProcAct(objSession, "M", "does not exist", dicKey)
    End Sub

    <Fact>
    Public Sub BusinessOperations_AddFetchModifyViewDelete_WithBothGrids()
        Dim objSession As HttpSession = FnOpen(StrBusOprAdd)
        Dim StrKey As String = FnKey("O")
        Dim dicKey As New Dictionary(Of String, String) From {{"TXTOprtnId", StrKey}}
        Assert.Contains(">Credit</option>", objSession.Html)

        ProcAct(objSession, "N", Nothing, dicKey)
        ProcAct(objSession, "C", "confirmed", New Dictionary(Of String, String) From {
            {"TXTPrdID", "SB"}, {"TXTOprtnName", "Cash deposit"}, {"TXTOprtnTypeID", "DEP"},
            {"GRDOperationDetails", FnRows("<OptnID>1</OptnID><GLHeadId>GL100</GLHeadId><GLHeadIdCD>C</GLHeadIdCD>")},
            {"GRDSettlementDetails", FnRows("<SetlmntId>CASH</SetlmntId><SNo>1</SNo>", "<SetlmntId>TRF</SetlmntId><SNo>2</SNo>")}})

        objSession.Toolbar("Z")
        ProcAct(objSession, "M", Nothing, dicKey)
        Assert.Equal("Cash deposit", objSession.FieldValue("TXTOprtnName"))
        Assert.Contains("<GLHeadId>GL100</GLHeadId>", objSession.FieldValue("GRDOperationDetails"))
        Assert.Contains("<SetlmntId>TRF</SetlmntId>", objSession.FieldValue("GRDSettlementDetails"))
        ProcAct(objSession, "F", "draft", New Dictionary(Of String, String) From {
            {"TXTOprtnName", "Cash deposit at branch"},
            {"GRDSettlementDetails", FnRows("<SetlmntId>CASH</SetlmntId><SNo>1</SNo>")}})

        ' The view screen shows the stored record in its own read-only fields.
        objSession.GetPage(StrBusOprAdd.Replace("_Add.aspx", "_View.aspx"))
        ProcAct(objSession, "V", Nothing, dicKey)
        Assert.Equal("Cash deposit at branch", objSession.FieldValue("VLBOprtnName"))
        Assert.Equal("SB", objSession.FieldValue("VLBPrdID"))
        Assert.DoesNotContain("TRF", objSession.FieldValue("GRDSettlementDetails"))
        objSession.Toolbar("Z")
        Assert.Contains("UL_BusinessOperationsEntity_Add.aspx", objSession.Url)

        ProcAct(objSession, "D", "deleted", dicKey)
        objSession.Toolbar("Z")
        ProcAct(objSession, "V", "does not exist", dicKey)
    End Sub

    <Fact>
    Public Sub ChargeLink_AddFetchModifyViewDelete()
        Dim objSession As HttpSession = FnOpen(StrChrgAdd)
        Dim dicKey As New Dictionary(Of String, String) From {{"TXTPrdID", FnKey("P")}, {"TXTPrdChrgID", "SVC"}}

        ProcAct(objSession, "N", Nothing, dicKey)
        ProcAct(objSession, "C", "confirmed", New Dictionary(Of String, String) From {
            {"TXTChrgBOID", "BO7"}, {"TXTAcctID", "1001"}, {"CHKIsAdjChrg", "on"},
            {"GRDChrgDetls", FnRows("<ChargeId>FEE</ChargeId><DChargeId>Ledger fee</DChargeId>", "<ChargeId>GST</ChargeId>")}})

        objSession.Toolbar("Z")
        ProcAct(objSession, "M", Nothing, dicKey)
        Assert.Equal("BO7", objSession.FieldValue("TXTChrgBOID"))
        Assert.Equal("on", objSession.FieldValue("CHKIsAdjChrg"))
        Assert.Null(objSession.FieldValue("CHKAllowSingleTime"))
        Assert.Contains("<DChargeId>Ledger fee</DChargeId>", objSession.FieldValue("GRDChrgDetls"))
        ProcAct(objSession, "F", "draft", New Dictionary(Of String, String) From {
            {"TXTAcctID", "1002"}, {"GRDChrgDetls", FnRows("<ChargeId>GST</ChargeId>")}})

        objSession.Toolbar("Z")
        ProcAct(objSession, "V", Nothing, dicKey)
        Assert.Contains("UL_ChrgBOLnk_View.aspx", objSession.Url)
        Assert.Equal("1002", objSession.FieldValue("TXTAcctID"))
        Assert.DoesNotContain("FEE", objSession.FieldValue("GRDChrgDetls"))
        objSession.Toolbar("Z")
        Assert.Contains("UL_ChrgBOLnk_Add.aspx", objSession.Url)

        ProcAct(objSession, "D", "deleted", dicKey)
        objSession.Toolbar("Z")
        ProcAct(objSession, "M", "does not exist", dicKey)
    End Sub

    <Fact>
    Public Sub ChargeLink_DraftConfirmApproveReject_AndHistory()
        Dim objSession As HttpSession = FnOpen(StrChrgAdd)
        Dim dicKey As New Dictionary(Of String, String) From {{"TXTPrdID", FnKey("P")}, {"TXTPrdChrgID", "AUT"}}

        ProcAct(objSession, "N", Nothing, dicKey)
        ProcAct(objSession, "F", "draft", New Dictionary(Of String, String) From {{"TXTChrgBOID", "BO1"}})
        objSession.Toolbar("Z")
        ProcAct(objSession, "U", "is not awaiting authorisation", dicKey)

        ' G fetches the draft and C confirms it; U fetches it for A.
        objSession.Toolbar("Z")
        ProcAct(objSession, "G", Nothing, dicKey)
        Assert.Equal("BO1", objSession.FieldValue("TXTChrgBOID"))
        ProcAct(objSession, "C", "confirmed", New Dictionary(Of String, String) From {{"TXTChrgBOID", "BO2"}})
        objSession.Toolbar("Z")
        ProcAct(objSession, "U", Nothing, dicKey)
        ProcAct(objSession, "A", "approved")
        Assert.Contains("id=""sbRecStatus"">A<", objSession.Html)

        ' H shows the version the confirmation replaced.
        objSession.Toolbar("Z")
        ProcAct(objSession, "H", Nothing, dicKey)
        Assert.Equal("BO1", objSession.FieldValue("TXTChrgBOID"))

        objSession.Toolbar("Z")
        ProcAct(objSession, "M", Nothing, dicKey)
        ProcAct(objSession, "C", "confirmed", New Dictionary(Of String, String) From {{"TXTChrgBOID", "BO3"}})
        objSession.Toolbar("Z")
        ProcAct(objSession, "U", Nothing, dicKey)
        ProcAct(objSession, "R", "rejected")
        objSession.Toolbar("Z")
        ProcAct(objSession, "G", "No draft", dicKey)
    End Sub

    <Fact>
    Public Sub ReceiptMarking_AddFetchModifyViewDelete()
        Dim objSession As HttpSession = FnOpen(StrMarkAdd)
        Dim dicKey As New Dictionary(Of String, String) From {{"TXTBrID", "HO"}, {"TXTPrdID", "FD"}, {"TXTAcctID", FnKey("A")}}
        Assert.Contains(">Form 15H</option>", objSession.Html)
        Assert.Contains(">Senior citizen</option>", objSession.Html)

        ProcAct(objSession, "N", Nothing, dicKey)
        ProcAct(objSession, "C", "confirmed", New Dictionary(Of String, String) From {
            {"TXTCertType", "FDR"}, {"CBOCertType", "15G"}, {"CBOTaxReason", "SC"}, {"Autoreneval", "Y"},
            {"TTDCertIssDt", "15/03/2024"}, {"SLABAMOUNTFRM", "1000"}, {"TXTIFSC", "IFSC0001"}})

        objSession.Toolbar("Z")
        ProcAct(objSession, "M", Nothing, dicKey)
        Assert.Equal("FDR", objSession.FieldValue("TXTCertType"))
        Assert.Equal("15G", objSession.FieldValue("CBOCertType"))
        Assert.Equal("SC", objSession.FieldValue("CBOTaxReason"))
        Assert.Equal("Y", objSession.FieldValue("Autoreneval"))
        Assert.Equal("15/03/2024", objSession.FieldValue("TTDCertIssDt"))
        Assert.Equal("1000", objSession.FieldValue("SLABAMOUNTFRM"))
        ProcAct(objSession, "F", "draft", New Dictionary(Of String, String) From {{"CBOCertType", "15H"}, {"leanmarking", "N"}})

        ' The screen is its own view page.
        objSession.Toolbar("Z")
        ProcAct(objSession, "V", Nothing, dicKey)
        Assert.Contains("UL_FMarking_Add.aspx", objSession.Url)
        Assert.Equal("15H", objSession.FieldValue("CBOCertType"))
        Assert.Equal("N", objSession.FieldValue("leanmarking"))
        objSession.Toolbar("Z")
        Assert.Equal("", objSession.FieldValue("TXTCertType"))

        ProcAct(objSession, "D", "deleted", dicKey)
        objSession.Toolbar("Z")
        ProcAct(objSession, "M", "does not exist", dicKey)
    End Sub

    <Fact>
    Public Sub Refusals_DuplicateKey_MissingRecord_EmptyKeyField()
        Dim objSession As HttpSession = FnOpen(StrBusOprAdd)
        Dim dicKey As New Dictionary(Of String, String) From {{"TXTOprtnId", FnKey("O")}}
        ProcAct(objSession, "N", Nothing, dicKey)
        ProcAct(objSession, "F", "draft", New Dictionary(Of String, String) From {{"TXTOprtnName", "Dup"}})
        objSession.Toolbar("Z")
        ProcAct(objSession, "N", "already exists", dicKey)
        objSession.Toolbar("Z")
        ProcAct(objSession, "D", "deleted", dicKey)

        objSession = FnOpen(StrBranchAdd)
        ProcAct(objSession, "M", "does not exist", New Dictionary(Of String, String) From {{"TXTBrId", FnKey("B")}})
        objSession.Toolbar("Z")
        ProcAct(objSession, "D", "does not exist", New Dictionary(Of String, String) From {{"TXTBrId", FnKey("B")}})

        ' One of the three key fields left empty.
        objSession = FnOpen(StrMarkAdd)
        ProcAct(objSession, "N", "AcctID is required", New Dictionary(Of String, String) From {{"TXTBrID", "HO"}, {"TXTPrdID", "FD"}})
        objSession = FnOpen(StrChrgAdd)
        ProcAct(objSession, "M", "PrdChrgID is required", New Dictionary(Of String, String) From {{"TXTPrdID", FnKey("P")}})
    End Sub

    <Fact>
    Public Sub GetIt_JumpsToTheRecord_AndCloseGoesToTheMenu()
        Dim objSession As HttpSession = FnOpen(StrChrgAdd)
        Dim StrKey As String = FnKey("P")
        ProcAct(objSession, "N", Nothing, New Dictionary(Of String, String) From {{"TXTPrdID", StrKey}, {"TXTPrdChrgID", "JMP"}})
        ProcAct(objSession, "F", "draft", New Dictionary(Of String, String) From {{"TXTChrgBOID", "BO9"}})

        objSession.GetPage(StrMarkAdd)
        objSession.PostBack("btnGetIt", New Dictionary(Of String, String) From {{"txtGetIt", "chgbo m " & StrKey & " JMP"}})
        Assert.Contains("UL_ChrgBOLnk_Add.aspx", objSession.Url)
        Assert.Equal("BO9", objSession.FieldValue("TXTChrgBOID"))

        objSession.PostBack("BtnClose")
        objSession.FollowLinkUp()
        Assert.Contains("Logged in as", objSession.Html)
    End Sub

End Class
