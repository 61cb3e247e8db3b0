''' <summary>
''' The business rules, business rule link and screen time restriction screens driven through the running host
''' (start.sh) as a browser does: add with grid rows, fetch, modify, view, delete, and the refusals of their
''' object managers.
''' </summary>
Public Class ScreenRuleTests

    Private Const StrRulesAdd As String = "/UL_FRWBusnsRulesEnt_Add.aspx?ACR=NMDVFCARLZPHGUE&MID=BRULE&SCR=BRULE&MPT=SAM%3EBusiness+Rules"
    Private Const StrLinkAdd As String = "/UL_FRWBusnsRuleLink_Add.aspx?ACR=NMDVFCARLZPHGUE&MID=BRLNK&SCR=BRLNK&MPT=SAM%3EBusiness+Rule+Link"
    Private Const StrTimeAdd As String = "/UL_SAM_sScreenTimeRstrct_Add.aspx?ACR=NMDVFCARLZPHGUE&MID=SCRTR&SCR=SCRTR&MPT=SAM%3EScreen+Time+Restriction"

    <Fact>
    Public Sub BusinessRules_AddFetchModifyViewDelete()
        Dim objSession As HttpSession = HttpSession.LoggedIn(StrRulesAdd)
        Dim StrKey As String = HttpSession.NewKey("BR")
        Dim dicKey As New Dictionary(Of String, String) From {{"TXTBRuleId", StrKey}}
        Assert.Contains(">Greater than</option>", objSession.Html)
        Assert.Contains(">Procedure</option>", objSession.Html)

        ' Add: N with the key, C saves the record with its grid rows; the same key again is refused.
        objSession.Act("N", Nothing, dicKey)
        objSession.Act("C", "confirmed", New Dictionary(Of String, String) From {
            {"TXTDescription", "Limit check"}, {"TXTSuccessMsgId", "M01"}, {"TXTFailureMsgId", "M02"},
            {"GRDGRDSubRules", HttpSession.GridRows("<SubRuleId>S1</SubRuleId><SPName>spLimit</SPName><oprtr>&gt;</oprtr><SeqOrder>1</SeqOrder>")}})
        objSession.Toolbar("Z")
        objSession.Act("N", "already exists", dicKey)

        ' Modify: M shows the record and its rows, F keeps the change as a draft.
        objSession.Toolbar("Z")
        objSession.Act("M", Nothing, dicKey)
        Assert.Equal("Limit check", objSession.FieldValue("TXTDescription"))
        Assert.Contains("<SPName>spLimit</SPName>", objSession.FieldValue("GRDGRDSubRules"))
        objSession.Act("F", "draft", New Dictionary(Of String, String) From {
            {"TXTDescription", "Limit and age check"},
            {"GRDGRDSubRules", HttpSession.GridRows("<SubRuleId>S1</SubRuleId><SPName>spLimit</SPName>", "<SubRuleId>S2</SubRuleId><SPName>spAge</SPName>")}})

        ' View: V opens the view page with the stored record; Z there returns to the entry page.
        objSession.Toolbar("Z")
        objSession.Toolbar("V", dicKey)
        Assert.Contains("UL_FRWBusnsRulesEnt_View.aspx", objSession.Url)
        Assert.Equal("Limit and age check", objSession.FieldValue("VLBDescription"))
        Assert.Contains("<SPName>spAge</SPName>", objSession.FieldValue("GRDGRDSubRules"))
        objSession.Toolbar("Z")
        Assert.Contains("UL_FRWBusnsRulesEnt_Add.aspx", objSession.Url)

        ' Delete, then the refusals: a missing record and an empty key.
        objSession.Act("D", "deleted", dicKey)
        objSession.Toolbar("Z")
        objSession.Act("M", "does not exist", dicKey)
        objSession.Toolbar("Z")
        objSession.Act("N", "BRuleId is required", New Dictionary(Of String, String) From {{"TXTBRuleId", ""}})
    End Sub

    <Fact>
    Public Sub BusinessRuleLink_AddFetchModifyViewDelete()
        Dim objSession As HttpSession = HttpSession.LoggedIn(StrLinkAdd)
        Dim StrKey As String = HttpSession.NewKey("CT")
        Dim dicKey As New Dictionary(Of String, String) From {{"CBOCallerType", "V"}, {"TXTCallerTypeId", StrKey}}
        Assert.Contains(">Service</option>", objSession.Html)
        Assert.Contains(">Approve</option>", objSession.Html)

        ' Add: N with the key, C saves the record with its grid rows; the same key again is refused.
        objSession.Act("N", Nothing, dicKey)
        objSession.Act("C", "confirmed", New Dictionary(Of String, String) From {
            {"TXTBruleId", "BR1"}, {"TXTSuccessAction", "OK"}, {"TXTFailureAction", "STOP"}, {"TTNChkOrder", "2"}, {"CBOOperation", "M"},
            {"GRDGRDBRDetails", HttpSession.GridRows("<BruleId>BR1</BruleId><ChkOrder>1</ChkOrder><Operation>N</Operation>")}})
        objSession.Toolbar("Z")
        objSession.Act("N", "already exists", dicKey)
        objSession.Toolbar("Z")
        objSession.Act("N", Nothing, New Dictionary(Of String, String) From {{"CBOCallerType", "S"}, {"TXTCallerTypeId", StrKey}})

        ' Get It "<screen> <mode> <keys>" opens the record for modify.
        objSession.Toolbar("Z")
        objSession.PostBack("btnGetIt", New Dictionary(Of String, String) From {{"txtGetIt", "BRLNK M V " & StrKey}})
        Assert.Equal(StrKey, objSession.FieldValue("TXTCallerTypeId"))
        Assert.Equal("STOP", objSession.FieldValue("TXTFailureAction"))
        ' The locked caller type renders disabled, so the browser neither lets it change nor posts it.
        Assert.DoesNotContain(objSession.Fields(), Function(f) f.Key = "CBOCallerType")
        Assert.Equal("2", objSession.FieldValue("TTNChkOrder"))
        Assert.Equal("M", objSession.FieldValue("CBOOperation"))
        Assert.Contains("<Operation>N</Operation>", objSession.FieldValue("GRDGRDBRDetails"))
        objSession.Act("F", "draft", New Dictionary(Of String, String) From {
            {"TXTFailureAction", "RETRY"}, {"CBOOperation", "D"},
            {"GRDGRDBRDetails", HttpSession.GridRows("<BruleId>BR1</BruleId>", "<BruleId>BR2</BruleId><Operation>A</Operation>")}})

        ' View: V opens the view page with the stored record; Z there returns to the entry page.
        objSession.Toolbar("Z")
        objSession.Toolbar("V", dicKey)
        Assert.Contains("UL_FRWBusnsRuleLink_View.aspx", objSession.Url)
        Assert.Equal(StrKey, objSession.FieldValue("TXTCallerTypeId"))
        Assert.Equal("RETRY", objSession.FieldValue("TXTFailureAction"))
        Assert.Equal("D", objSession.FieldValue("TXTOperation"))
        Assert.Contains("<BruleId>BR2</BruleId>", objSession.FieldValue("GRDGRDBRDetails"))
        objSession.Toolbar("Z")
        Assert.Contains("UL_FRWBusnsRuleLink_Add.aspx", objSession.Url)

        ' Delete, then the refusals: a missing record and an empty key.
        objSession.Act("D", "deleted", dicKey)
        objSession.Toolbar("Z")
        objSession.Act("M", "does not exist", dicKey)
        objSession.Toolbar("Z")
        objSession.Act("N", "CallerType is required", New Dictionary(Of String, String) From {{"CBOCallerType", ""}, {"TXTCallerTypeId", StrKey}})
    End Sub

    <Fact>
    Public Sub ScreenTimeRestriction_AddFetchModifyViewDelete()
        Dim objSession As HttpSession = HttpSession.LoggedIn(StrTimeAdd)
        Dim StrKey As String = HttpSession.NewKey("ST")
        Dim dicKey As New Dictionary(Of String, String) From {{"TXTMenu_Id", StrKey}}

        ' Add: N with the key, C saves the record with its grid rows; the same key again is refused.
        objSession.Act("N", Nothing, dicKey)
        objSession.Act("C", "confirmed", New Dictionary(Of String, String) From {
            {"GRDAddress", HttpSession.GridRows("<MondayStartTime>09:00</MondayStartTime><MondayEndTime>17:00</MondayEndTime>")}})
        objSession.Toolbar("Z")
        objSession.Act("N", "already exists", dicKey)

        ' Modify: M shows the record and its rows, F keeps the change as a draft.
        objSession.Toolbar("Z")
        objSession.Act("M", Nothing, dicKey)
        Assert.Contains("<MondayEndTime>17:00</MondayEndTime>", objSession.FieldValue("GRDAddress"))
        objSession.Act("F", "draft", New Dictionary(Of String, String) From {
            {"GRDAddress", HttpSession.GridRows("<MondayStartTime>08:00</MondayStartTime>", "<SaturdayStartTime>10:00</SaturdayStartTime>")}})

        ' View: V opens the view page with the stored record; Z there returns to the entry page.
        objSession.Toolbar("Z")
        objSession.Toolbar("V", dicKey)
        Assert.Contains("UL_SAM_sScreenTimeRstrct_View.aspx", objSession.Url)
        Assert.Equal(StrKey, objSession.FieldValue("TXTMenu_Id"))
        Assert.Contains("<SaturdayStartTime>10:00</SaturdayStartTime>", objSession.FieldValue("GRDAddress"))
        objSession.Toolbar("Z")
        Assert.Contains("UL_SAM_sScreenTimeRstrct_Add.aspx", objSession.Url)

        ' Delete, then the refusals: a missing record and an empty key.
        objSession.Act("D", "deleted", dicKey)
        objSession.Toolbar("Z")
        objSession.Act("M", "does not exist", dicKey)
        objSession.Toolbar("Z")
        objSession.Act("N", "Menu_Id is required", New Dictionary(Of String, String) From {{"TXTMenu_Id", ""}})
    End Sub

End Class
