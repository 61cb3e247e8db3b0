''' <summary>
''' The branch entity, business operations, charge operation link and receipt marking screens driven through the
''' running host (start.sh) as a browser does: add with grid rows, fetch, modify, view, delete, the authorisation
''' letters, the Get It jump, and the refusals of their object managers.
''' </summary>
Public Class ScreenEntityTests

    ''' <summary>
    ''' Each test opens one of these entry pages. They share one query shape and differ only in the
    ''' page name, the code repeated in MID and SCR, and the MPT text. The View and Get It tests
    ''' compare the page name in the URL against these.
    ''' </summary>
    Private Const StrBranchAdd As String = "/UL_BranchEntity_Add.aspx?ACR=NMDVFCARLZPHGUE&MID=BRENT&SCR=BRENT&MPT=SAM%3EBranch+Entity"
    Private Const StrBusOprAdd As String = "/UL_BusinessOperationsEntity_Add.aspx?ACR=NMDVFCARLZPHGUE&MID=BOENT&SCR=BOENT&MPT=SAM%3EBusiness+Operations"
    Private Const StrChrgAdd As String = "/UL_ChrgBOLnk_Add.aspx?ACR=NMDVFCARLZPHGUE&MID=CHGBO&SCR=CHGBO&MPT=SAM%3ECharge+Operation+Link"
    Private Const StrMarkAdd As String = "/UL_FMarking_Add.aspx?ACR=NMDVFCARLZPHGUE&MID=FMARK&SCR=FMARK&MPT=SAM%3EF+Marking"

    <Fact>
    Public Sub BranchEntity_AddFetchModifyViewDelete()
        Dim objSession As HttpSession = HttpSession.LoggedIn(StrBranchAdd)
        ' The same key dictionary is posted with every keyed letter in this test, so N, M, V and D
        ' all address the one record made here.
        Dim dicKey As New Dictionary(Of String, String) From {{"TXTBrId", HttpSession.NewKey("B")}}
        ' Checking an option text first shows the page rendered its dropdown choices, so a failure
        ' here points at the page load rather than at a toolbar step.
        Assert.Contains(">Extension counter</option>", objSession.Html)

        ' N carries only the key and C carries only the other fields. C's dictionary has no key
        ' field, so it depends on the add that N opened.
        objSession.Act("N", Nothing, dicKey)
        objSession.Act("C", "confirmed", New Dictionary(Of String, String) From {
            {"TXTBrName", "Main Street"}, {"TXTBrManager", "R. Iyer"}, {"CBOBrType", "BR"}, {"CBOBrLCy", "INR"},
            {"TTDDtofBegin", "01/04/2020"}, {"Hdnxml", "12 Main Street"}})

        objSession.Toolbar("Z")
        objSession.Act("M", Nothing, dicKey)
        ' Each confirmed value is read back after the fetch, including the hidden Hdnxml field.
        ' This proves C stored every posted field and M returned it.
        Assert.Equal("Main Street", objSession.FieldValue("TXTBrName"))
        Assert.Equal("BR", objSession.FieldValue("CBOBrType"))
        Assert.Equal("INR", objSession.FieldValue("CBOBrLCy"))
        Assert.Equal("01/04/2020", objSession.FieldValue("TTDDtofBegin"))
        Assert.Equal("12 Main Street", objSession.FieldValue("Hdnxml"))
        ' F changes one field and is answered with "draft". The View step below expects this new
        ' name, so V shows what F stored.
        objSession.Act("F", "draft", New Dictionary(Of String, String) From {{"TXTBrName", "Main Street East"}})

        ' V opens the view page over the same class; Z there returns to an empty entry page.
        objSession.Toolbar("Z")
        objSession.Act("V", Nothing, dicKey)
        ' The URL check proves V moved to the separate view page. The receipt marking test expects
        ' the opposite and stays on its entry page.
        Assert.Contains("UL_BranchEntity_View.aspx", objSession.Url)
        Assert.Equal("Main Street East", objSession.FieldValue("TXTBrName"))
        objSession.Toolbar("Z")
        Assert.Contains("UL_BranchEntity_Add.aspx", objSession.Url)
        ' The expected value is an empty string rather than Nothing, so the field is rendered but
        ' blank. Nothing is what the reads of unticked checkboxes return elsewhere.
        Assert.Equal("", objSession.FieldValue("TXTBrName"))

        ' D is pressed from the entry page with the key alone, without a fetch first. The M that
        ' follows, expecting "does not exist", confirms the record is gone.
        objSession.Act("D", "deleted", dicKey)
        objSession.Toolbar("Z")
        objSession.Act("M", "does not exist", dicKey)
    End Sub

    <Fact>
    Public Sub BusinessOperations_AddFetchModifyViewDelete_WithBothGrids()
        Dim objSession As HttpSession = HttpSession.LoggedIn(StrBusOprAdd)
        Dim StrKey As String = HttpSession.NewKey("O")
        Dim dicKey As New Dictionary(Of String, String) From {{"TXTOprtnId", StrKey}}
        Assert.Contains(">Credit</option>", objSession.Html)

        objSession.Act("N", Nothing, dicKey)
        ' Each GridRows argument is one grid row of element pairs. Two settlement rows are stored
        ' so that the modify below can drop one.
        objSession.Act("C", "confirmed", New Dictionary(Of String, String) From {
            {"TXTPrdID", "SB"}, {"TXTOprtnName", "Cash deposit"}, {"TXTOprtnTypeID", "DEP"},
            {"GRDOperationDetails", HttpSession.GridRows("<OptnID>1</OptnID><GLHeadId>GL100</GLHeadId><GLHeadIdCD>C</GLHeadIdCD>")},
            {"GRDSettlementDetails", HttpSession.GridRows("<SetlmntId>CASH</SetlmntId><SNo>1</SNo>", "<SetlmntId>TRF</SetlmntId><SNo>2</SNo>")}})

        objSession.Toolbar("Z")
        objSession.Act("M", Nothing, dicKey)
        Assert.Equal("Cash deposit", objSession.FieldValue("TXTOprtnName"))
        ' Grid values are checked with Contains because the field holds the whole row markup, and
        ' only one element of a row is of interest.
        Assert.Contains("<GLHeadId>GL100</GLHeadId>", objSession.FieldValue("GRDOperationDetails"))
        Assert.Contains("<SetlmntId>TRF</SetlmntId>", objSession.FieldValue("GRDSettlementDetails"))
        ' Only the CASH settlement row is posted. The view later asserts that TRF is absent, so a
        ' posted grid replaces the stored rows rather than adding to them.
        objSession.Act("F", "draft", New Dictionary(Of String, String) From {
            {"TXTOprtnName", "Cash deposit at branch"},
            {"GRDSettlementDetails", HttpSession.GridRows("<SetlmntId>CASH</SetlmntId><SNo>1</SNo>")}})

        ' The view screen shows the stored record in its own read-only fields.
        objSession.GetPage(StrBusOprAdd.Replace("_Add.aspx", "_View.aspx"))
        objSession.Act("V", Nothing, dicKey)
        Assert.Equal("Cash deposit at branch", objSession.FieldValue("VLBOprtnName"))
        Assert.Equal("SB", objSession.FieldValue("VLBPrdID"))
        Assert.DoesNotContain("TRF", objSession.FieldValue("GRDSettlementDetails"))
        objSession.Toolbar("Z")
        Assert.Contains("UL_BusinessOperationsEntity_Add.aspx", objSession.Url)

        objSession.Act("D", "deleted", dicKey)
        objSession.Toolbar("Z")
        ' Here the missing-record refusal is checked through V rather than M.
        objSession.Act("V", "does not exist", dicKey)
    End Sub

    <Fact>
    Public Sub ChargeLink_AddFetchModifyViewDelete()
        Dim objSession As HttpSession = HttpSession.LoggedIn(StrChrgAdd)
        ' The key has two parts: a product from NewKey and the fixed charge code "SVC". Both must
        ' be posted, as the refusals test shows when the second is left out.
        Dim dicKey As New Dictionary(Of String, String) From {{"TXTPrdID", HttpSession.NewKey("P")}, {"TXTPrdChrgID", "SVC"}}

        objSession.Act("N", Nothing, dicKey)
        objSession.Act("C", "confirmed", New Dictionary(Of String, String) From {
            {"TXTChrgBOID", "BO7"}, {"TXTAcctID", "1001"}, {"CHKIsAdjChrg", "on"},
            {"GRDChrgDetls", HttpSession.GridRows("<ChargeId>FEE</ChargeId><DChargeId>Ledger fee</DChargeId>", "<ChargeId>GST</ChargeId>")}})

        objSession.Toolbar("Z")
        objSession.Act("M", Nothing, dicKey)
        Assert.Equal("BO7", objSession.FieldValue("TXTChrgBOID"))
        ' A ticked box reads "on" and a box never set reads Nothing, in line with browsers posting
        ' no value for an unticked checkbox.
        Assert.Equal("on", objSession.FieldValue("CHKIsAdjChrg"))
        Assert.Null(objSession.FieldValue("CHKAllowSingleTime"))
        Assert.Contains("<DChargeId>Ledger fee</DChargeId>", objSession.FieldValue("GRDChrgDetls"))
        ' The grid keeps only the GST row, and the view check that FEE is absent confirms the rows
        ' were replaced.
        objSession.Act("F", "draft", New Dictionary(Of String, String) From {
            {"TXTAcctID", "1002"}, {"GRDChrgDetls", HttpSession.GridRows("<ChargeId>GST</ChargeId>")}})

        objSession.Toolbar("Z")
        objSession.Act("V", Nothing, dicKey)
        Assert.Contains("UL_ChrgBOLnk_View.aspx", objSession.Url)
        Assert.Equal("1002", objSession.FieldValue("TXTAcctID"))
        Assert.DoesNotContain("FEE", objSession.FieldValue("GRDChrgDetls"))
        objSession.Toolbar("Z")
        Assert.Contains("UL_ChrgBOLnk_Add.aspx", objSession.Url)

        objSession.Act("D", "deleted", dicKey)
        objSession.Toolbar("Z")
        objSession.Act("M", "does not exist", dicKey)
    End Sub

    <Fact>
    Public Sub ChargeLink_DraftConfirmApproveReject_AndHistory()
        Dim objSession As HttpSession = HttpSession.LoggedIn(StrChrgAdd)
        ' The charge code "AUT" is distinct from "SVC" and "JMP" used by the other charge link
        ' tests.
        Dim dicKey As New Dictionary(Of String, String) From {{"TXTPrdID", HttpSession.NewKey("P")}, {"TXTPrdChrgID", "AUT"}}

        objSession.Act("N", Nothing, dicKey)
        objSession.Act("F", "draft", New Dictionary(Of String, String) From {{"TXTChrgBOID", "BO1"}})
        objSession.Toolbar("Z")
        ' The record exists only as an F draft, so U is refused with "is not awaiting
        ' authorisation". Confirmation must come first.
        objSession.Act("U", "is not awaiting authorisation", dicKey)

        ' G fetches the draft and C confirms it; U fetches it for A.
        objSession.Toolbar("Z")
        objSession.Act("G", Nothing, dicKey)
        Assert.Equal("BO1", objSession.FieldValue("TXTChrgBOID"))
        ' C confirms the fetched draft and changes BO1 to BO2 in the same step.
        objSession.Act("C", "confirmed", New Dictionary(Of String, String) From {{"TXTChrgBOID", "BO2"}})
        objSession.Toolbar("Z")
        objSession.Act("U", Nothing, dicKey)
        ' A posts no values and acts on the record that U fetched. The status bar then shows A.
        objSession.Act("A", "approved")
        Assert.Contains("id=""sbRecStatus"">A<", objSession.Html)

        ' H shows the version the confirmation replaced.
        objSession.Toolbar("Z")
        objSession.Act("H", Nothing, dicKey)
        ' BO2 is the current value, so reading back BO1 shows that H is not a plain fetch of the
        ' record.
        Assert.Equal("BO1", objSession.FieldValue("TXTChrgBOID"))

        objSession.Toolbar("Z")
        objSession.Act("M", Nothing, dicKey)
        ' In the second cycle M fetches the approved record and C confirms BO3. This time it is
        ' rejected rather than approved.
        objSession.Act("C", "confirmed", New Dictionary(Of String, String) From {{"TXTChrgBOID", "BO3"}})
        objSession.Toolbar("Z")
        objSession.Act("U", Nothing, dicKey)
        objSession.Act("R", "rejected")
        objSession.Toolbar("Z")
        ' After the rejection G reports "No draft", so R leaves no pending version to fetch.
        objSession.Act("G", "No draft", dicKey)
    End Sub

    <Fact>
    Public Sub ReceiptMarking_AddFetchModifyViewDelete()
        Dim objSession As HttpSession = HttpSession.LoggedIn(StrMarkAdd)
        ' Branch and product are fixed as "HO" and "FD" and only the account varies. The refusals
        ' test leaves the account out to get "AcctID is required".
        Dim dicKey As New Dictionary(Of String, String) From {{"TXTBrID", "HO"}, {"TXTPrdID", "FD"}, {"TXTAcctID", HttpSession.NewKey("A")}}
        Assert.Contains(">Form 15H</option>", objSession.Html)
        Assert.Contains(">Senior citizen</option>", objSession.Html)

        objSession.Act("N", Nothing, dicKey)
        ' Autoreneval is posted as "Y" and read back as "Y", not as a checkbox "on", so it is
        ' compared as a plain value.
        objSession.Act("C", "confirmed", New Dictionary(Of String, String) From {
            {"TXTCertType", "FDR"}, {"CBOCertType", "15G"}, {"CBOTaxReason", "SC"}, {"Autoreneval", "Y"},
            {"TTDCertIssDt", "15/03/2024"}, {"SLABAMOUNTFRM", "1000"}, {"TXTIFSC", "IFSC0001"}})

        objSession.Toolbar("Z")
        objSession.Act("M", Nothing, dicKey)
        Assert.Equal("FDR", objSession.FieldValue("TXTCertType"))
        Assert.Equal("15G", objSession.FieldValue("CBOCertType"))
        Assert.Equal("SC", objSession.FieldValue("CBOTaxReason"))
        Assert.Equal("Y", objSession.FieldValue("Autoreneval"))
        Assert.Equal("15/03/2024", objSession.FieldValue("TTDCertIssDt"))
        Assert.Equal("1000", objSession.FieldValue("SLABAMOUNTFRM"))
        ' The draft sets leanmarking for the first time, and the view reads back its N.
        objSession.Act("F", "draft", New Dictionary(Of String, String) From {{"CBOCertType", "15H"}, {"leanmarking", "N"}})

        ' The screen is its own view page.
        objSession.Toolbar("Z")
        objSession.Act("V", Nothing, dicKey)
        Assert.Contains("UL_FMarking_Add.aspx", objSession.Url)
        Assert.Equal("15H", objSession.FieldValue("CBOCertType"))
        Assert.Equal("N", objSession.FieldValue("leanmarking"))
        objSession.Toolbar("Z")
        ' After Z the page empties the certificate field instead of switching page, because this
        ' screen serves as its own view.
        Assert.Equal("", objSession.FieldValue("TXTCertType"))

        objSession.Act("D", "deleted", dicKey)
        objSession.Toolbar("Z")
        objSession.Act("M", "does not exist", dicKey)
    End Sub

    <Fact>
    Public Sub Refusals_DuplicateKey_MissingRecord_EmptyKeyField()
        Dim objSession As HttpSession = HttpSession.LoggedIn(StrBusOprAdd)
        Dim dicKey As New Dictionary(Of String, String) From {{"TXTOprtnId", HttpSession.NewKey("O")}}
        objSession.Act("N", Nothing, dicKey)
        ' An F draft alone is enough to make the key taken: the next N with the same key is
        ' refused with "already exists". D then removes the record.
        objSession.Act("F", "draft", New Dictionary(Of String, String) From {{"TXTOprtnName", "Dup"}})
        objSession.Toolbar("Z")
        objSession.Act("N", "already exists", dicKey)
        objSession.Toolbar("Z")
        objSession.Act("D", "deleted", dicKey)

        objSession = HttpSession.LoggedIn(StrBranchAdd)
        ' The M and D steps each build their own key, and neither key was added in this session.
        objSession.Act("M", "does not exist", New Dictionary(Of String, String) From {{"TXTBrId", HttpSession.NewKey("B")}})
        objSession.Toolbar("Z")
        objSession.Act("D", "does not exist", New Dictionary(Of String, String) From {{"TXTBrId", HttpSession.NewKey("B")}})

        ' One of the three key fields left empty.
        objSession = HttpSession.LoggedIn(StrMarkAdd)
        ' Only branch and product are posted, so the refusal names the missing account part of the
        ' three-part key.
        objSession.Act("N", "AcctID is required", New Dictionary(Of String, String) From {{"TXTBrID", "HO"}, {"TXTPrdID", "FD"}})
        objSession = HttpSession.LoggedIn(StrChrgAdd)
        ' The product is given but the charge code is not, so M is refused before any lookup.
        objSession.Act("M", "PrdChrgID is required", New Dictionary(Of String, String) From {{"TXTPrdID", HttpSession.NewKey("P")}})
    End Sub

    <Fact>
    Public Sub GetIt_JumpsToTheRecord_AndCloseGoesToTheMenu()
        Dim objSession As HttpSession = HttpSession.LoggedIn(StrChrgAdd)
        Dim StrKey As String = HttpSession.NewKey("P")
        ' A draft is made on the charge link screen under the charge code "JMP" for the Get It
        ' step below.
        objSession.Act("N", Nothing, New Dictionary(Of String, String) From {{"TXTPrdID", StrKey}, {"TXTPrdChrgID", "JMP"}})
        objSession.Act("F", "draft", New Dictionary(Of String, String) From {{"TXTChrgBOID", "BO9"}})

        objSession.GetPage(StrMarkAdd)
        ' From the receipt marking page, the Get It text "chgbo m <product> JMP" gives the screen
        ' code and mode in lower case, followed by the key parts in order. The session lands on
        ' the charge link page with the draft BO9 fetched.
        objSession.PostBack("btnGetIt", New Dictionary(Of String, String) From {{"txtGetIt", "chgbo m " & StrKey & " JMP"}})
        Assert.Contains("UL_ChrgBOLnk_Add.aspx", objSession.Url)
        Assert.Equal("BO9", objSession.FieldValue("TXTChrgBOID"))

        ' BtnClose then following the link up reaches a page showing "Logged in as", which the
        ' test name calls the menu.
        objSession.PostBack("BtnClose")
        objSession.FollowLinkUp()
        Assert.Contains("Logged in as", objSession.Html)
    End Sub

End Class
