''' <summary>
''' The user screens in the running host (start.sh): UI mapping, user leave block and unblock and user time
''' restriction, driven through their toolbars as a browser does, checked by what the pages show back.
''' </summary>
Public Class ScreenUserTests

    ''' <summary>
    ''' {0} is used twice, so MID and SCR are always equal. For example,
    ''' FnOpen("UL_UIMapping_Add.aspx", "UIMAP", "UI+Mapping") opens
    ''' "/UL_UIMapping_Add.aspx?ACR=…&amp;MID=UIMAP&amp;SCR=UIMAP&amp;MPT=SAM%3EUI+Mapping".
    ''' </summary>
    Private Const StrQuery As String = "?ACR=NMDVFCARLZPHGUE&MID={0}&SCR={0}&MPT=SAM%3E{1}"

    Private Shared Function FnOpen(ByVal StrPage As String, ByVal StrMid As String, ByVal StrName As String) As HttpSession
        Dim objSession As HttpSession = HttpSession.LoggedIn("/" & StrPage & String.Format(StrQuery, StrMid, StrName))
        ' Checking that the URL still names the page makes a redirect elsewhere fail here, not in
        ' a later action.
        Assert.Contains(StrPage, objSession.Url)
        Return objSession
    End Function

    ''' <summary>
    ''' Arguments alternate between a field name and its value. For example, ("A", "1", "B") loops
    ''' only over i = 0 and yields A=1, so a trailing name without a value is dropped. A repeated
    ''' name keeps its last value, and no arguments give an empty dictionary.
    ''' </summary>
    Private Shared Function FnValues(ByVal ParamArray StrPairs() As String) As Dictionary(Of String, String)
        Dim dicValues As New Dictionary(Of String, String)
        For i As Integer = 0 To StrPairs.Length - 2 Step 2
            dicValues(StrPairs(i)) = StrPairs(i + 1)
        Next
        Return dicValues
    End Function

    ' Presses a toolbar letter, checks the message the page shows (Nothing = no message box) and closes it.
    Private Shared Sub ProcAct(ByVal objSession As HttpSession, ByVal StrLetter As String, ByVal StrMsg As String, _
                               ByVal ParamArray StrPairs() As String)
        ' With no pairs, as for Z, Act receives an empty dictionary, not Nothing.
        objSession.Act(StrLetter, StrMsg, FnValues(StrPairs))
    End Sub

    <Fact>
    Public Sub UIMapping_AddFetchModifyViewDelete_WithGridRows()
        Dim objSession As HttpSession = FnOpen("UL_UIMapping_Add.aspx", "UIMAP", "UI+Mapping")
        Dim StrKey As String = HttpSession.NewKey("UM")

        ProcAct(objSession, "N", Nothing, "TXTScrId", StrKey)
        ' The grid is posted as raw ROWS markup instead of through GridRows. Its second row
        ' carries GLHeadName but no OprtnName.
        ProcAct(objSession, "C", "confirmed", "CHKShowApprop", "on", "GRDDetails",
                "<ROWS><ROW><OprtnId>OP1</OprtnId><OprtnName>Cash deposit</OprtnName><SetlmntId>S1</SetlmntId></ROW>" &
                "<ROW><OprtnId>OP2</OprtnId><GLHeadName>Loans</GLHeadName></ROW></ROWS>")

        ' Fetch for modify shows the record with both grid rows; F keeps a change (one row less) as a draft.
        ProcAct(objSession, "Z", Nothing)
        ProcAct(objSession, "M", Nothing, "TXTScrId", StrKey)
        Assert.Equal("on", objSession.FieldValue("CHKShowApprop"))
        Assert.Null(objSession.FieldValue("CHKWOAcct"))
        Assert.Contains("<OprtnName>Cash deposit</OprtnName>", objSession.FieldValue("GRDDetails"))
        ' The second row's GLHeadName is looked for in the page HTML as a rendered value, not in
        ' the grid field.
        Assert.Contains("value=""Loans""", objSession.Html)
        ' The draft replaces both rows with a single OP3 row. The view compares the grid for exact
        ' equality with this markup, so the stored rows come back unchanged and the earlier rows
        ' are gone.
        ProcAct(objSession, "F", "draft", "CHKWOAcct", "on", "GRDDetails",
                "<ROWS><ROW><OprtnId>OP3</OprtnId><OprtnName>Transfer</OprtnName></ROW></ROWS>")

        ' View opens the view page with the stored record; Z there returns to an empty entry page.
        ProcAct(objSession, "Z", Nothing)
        ProcAct(objSession, "V", Nothing, "TXTScrId", StrKey)
        Assert.Contains("UL_UIMapping_View.aspx", objSession.Url)
        Assert.Equal(StrKey, objSession.FieldValue("TXTScrId"))
        Assert.Equal("on", objSession.FieldValue("CHKWOAcct"))
        Assert.Null(objSession.FieldValue("CHKAutoCr"))
        Assert.Equal("<ROWS><ROW><OprtnId>OP3</OprtnId><OprtnName>Transfer</OprtnName></ROW></ROWS>", objSession.FieldValue("GRDDetails"))
        ProcAct(objSession, "Z", Nothing)
        Assert.Contains("UL_UIMapping_Add.aspx", objSession.Url)
        ' After Z the grid field reads as an empty string, so the entry page keeps the field but
        ' drops the rows.
        Assert.Equal("", objSession.FieldValue("GRDDetails"))

        ProcAct(objSession, "D", "deleted", "TXTScrId", StrKey)
        ProcAct(objSession, "Z", Nothing)
        ProcAct(objSession, "M", "does not exist", "TXTScrId", StrKey)
    End Sub

    ''' <summary>
    ''' Block and unblock run the same steps and expect the same SL reason option.
    ''' </summary>
    <Theory>
    <InlineData("UL_UserLeaveBlock_Add.aspx", "ULBLK", "User+Leave+Block")>
    <InlineData("UL_UserLeaveUnBlock_Add.aspx", "ULUBK", "User+Leave+Unblock")>
    Public Sub UserLeave_AddFetchModifyViewDelete(ByVal StrPage As String, ByVal StrMid As String, ByVal StrName As String)
        Dim objSession As HttpSession = FnOpen(StrPage, StrMid, StrName)
        Dim StrKey As String = HttpSession.NewKey("U")

        ' The block reasons come from the database.
        Assert.Contains("<option value=""SL"">Sick leave</option>", objSession.Html)

        ProcAct(objSession, "N", Nothing, "TXTUsrID", StrKey)
        ProcAct(objSession, "C", "confirmed", "TXTUsrName", "Asha Rao", "TXTEmpId", "E77", "TXTBrId", "HO",
                "TXTDefaultRoleId", "CLERK", "TTDFromDate", "01/02/2024", "TTDToDate", "10/02/2024",
                "CBOBlockStatus", "SL")

        ProcAct(objSession, "Z", Nothing)
        ProcAct(objSession, "M", Nothing, "TXTUsrID", StrKey)
        Assert.Equal("Asha Rao", objSession.FieldValue("TXTUsrName"))
        Assert.Equal("10/02/2024", objSession.FieldValue("TTDToDate"))
        Assert.Equal("SL", objSession.FieldValue("CBOBlockStatus"))
        Assert.Null(objSession.FieldValue("CHKBlocked"))
        ' The draft changes three things at once: the status from SL to CL, CHKBlocked to on and
        ' the end date to 12/02/2024. The view asserts all three.
        ProcAct(objSession, "F", "draft", "CBOBlockStatus", "CL", "CHKBlocked", "on", "TTDToDate", "12/02/2024")

        ' View shows the record read-only on the screen's own page; Z there clears it.
        ProcAct(objSession, "Z", Nothing)
        ProcAct(objSession, "V", Nothing, "TXTUsrID", StrKey)
        ' The URL still names the Add page, so V shows the record on the same page.
        Assert.Contains(StrPage, objSession.Url)
        Assert.Equal("CL", objSession.FieldValue("CBOBlockStatus"))
        Assert.Equal("12/02/2024", objSession.FieldValue("TTDToDate"))
        Assert.Equal("on", objSession.FieldValue("CHKBlocked"))
        ProcAct(objSession, "Z", Nothing)
        Assert.Equal("", objSession.FieldValue("TXTUsrName"))

        ' Get It "<screen> M <key>" reopens the screen with the record fetched for modify.
        objSession.PostBack("btnGetIt", FnValues("txtGetIt", StrMid & " M " & StrKey))
        Assert.Equal(StrKey, objSession.FieldValue("TXTUsrID"))
        Assert.Equal("Asha Rao", objSession.FieldValue("TXTUsrName"))
        ProcAct(objSession, "Z", Nothing)

        ProcAct(objSession, "D", "deleted", "TXTUsrID", StrKey)
        ProcAct(objSession, "Z", Nothing)
        ProcAct(objSession, "M", "does not exist", "TXTUsrID", StrKey)
    End Sub

    <Fact>
    Public Sub UserTimeRestriction_AddFetchModifyViewDelete_WithGridRows()
        Dim objSession As HttpSession = FnOpen("UL_UserTimeRestriction_Add.aspx", "UTRST", "User+Time+Restriction")
        Dim StrKey As String = HttpSession.NewKey("UT")

        ProcAct(objSession, "N", Nothing, "TXTUsrId", StrKey)
        ' Two grid rows are stored, one for Monday and one for Saturday, so the fetch below can
        ' find the Saturday end time.
        ProcAct(objSession, "C", "confirmed", "GRDADDRESS",
                "<ROWS><ROW><MondayStartTime>09:00</MondayStartTime><MondayEndTime>17:00</MondayEndTime></ROW>" &
                "<ROW><SaturdayStartTime>10:00</SaturdayStartTime><SaturdayEndTime>13:00</SaturdayEndTime></ROW></ROWS>")

        ProcAct(objSession, "Z", Nothing)
        ProcAct(objSession, "M", Nothing, "TXTUsrId", StrKey)
        Assert.Null(objSession.FieldValue("CHKAllowHolidayAccess"))
        Assert.Contains("<SaturdayEndTime>13:00</SaturdayEndTime>", objSession.FieldValue("GRDADDRESS"))
        ' The draft grid holds only a Friday row, and the view's exact comparison confirms the
        ' Monday and Saturday rows were replaced.
        ProcAct(objSession, "F", "draft", "CHKAllowHolidayAccess", "on", "GRDADDRESS",
                "<ROWS><ROW><FridayStartTime>08:30</FridayStartTime></ROW></ROWS>")

        ' View opens the view page (markup over the entry class) with the stored record.
        ProcAct(objSession, "Z", Nothing)
        ProcAct(objSession, "V", Nothing, "TXTUsrId", StrKey)
        Assert.Contains("UL_UserTimeRestriction_View.aspx", objSession.Url)
        Assert.Equal(StrKey, objSession.FieldValue("TXTUsrId"))
        Assert.Equal("on", objSession.FieldValue("CHKAllowHolidayAccess"))
        Assert.Equal("<ROWS><ROW><FridayStartTime>08:30</FridayStartTime></ROW></ROWS>", objSession.FieldValue("GRDADDRESS"))
        ProcAct(objSession, "Z", Nothing)
        Assert.Contains("UL_UserTimeRestriction_Add.aspx", objSession.Url)

        ProcAct(objSession, "D", "deleted", "TXTUsrId", StrKey)
        ProcAct(objSession, "Z", Nothing)
        ProcAct(objSession, "M", "does not exist", "TXTUsrId", StrKey)
    End Sub

    ' The day times typed in the boxes (the one-row table beside the grid) are stored and shown again on fetch and View.
    <Fact>
    Public Sub UserTimeRestriction_DayTimes_StoredAndFetchedBack()
        Dim objSession As HttpSession = FnOpen("UL_UserTimeRestriction_Add.aspx", "UTRST", "User+Time+Restriction")
        Dim StrKey As String = HttpSession.NewKey("UD")

        ProcAct(objSession, "N", Nothing, "TXTUsrId", StrKey)
        ' The times go in separate TIM fields with no grid value. Both M and V must return them.
        ProcAct(objSession, "C", "confirmed", "TIMMondayStartTime", "09:00", "TIMSaturdayEndTime", "13:00")
        ProcAct(objSession, "Z", Nothing)
        ProcAct(objSession, "M", Nothing, "TXTUsrId", StrKey)
        Assert.Equal("09:00", objSession.FieldValue("TIMMondayStartTime"))
        Assert.Equal("13:00", objSession.FieldValue("TIMSaturdayEndTime"))
        ProcAct(objSession, "Z", Nothing)
        ProcAct(objSession, "V", Nothing, "TXTUsrId", StrKey)
        Assert.Equal("09:00", objSession.FieldValue("TIMMondayStartTime"))
    End Sub

    ' The object manager refuses a key that is taken, a record that is not there and an empty key.
    <Theory>
    <InlineData("UL_UIMapping_Add.aspx", "UIMAP", "UI+Mapping", "TXTScrId", "ScrId")>
    <InlineData("UL_UserLeaveBlock_Add.aspx", "ULBLK", "User+Leave+Block", "TXTUsrID", "UsrID")>
    <InlineData("UL_UserLeaveUnBlock_Add.aspx", "ULUBK", "User+Leave+Unblock", "TXTUsrID", "UsrID")>
    <InlineData("UL_UserTimeRestriction_Add.aspx", "UTRST", "User+Time+Restriction", "TXTUsrId", "UsrId")>
    Public Sub Refusals_DuplicateMissingEmptyKey(ByVal StrPage As String, ByVal StrMid As String, ByVal StrName As String, _
                                                  ByVal StrKeyCtl As String, ByVal StrKeyCol As String)
        Dim objSession As HttpSession = FnOpen(StrPage, StrMid, StrName)
        Dim StrKey As String = HttpSession.NewKey("R")

        ' M and D are tried on a key that was never added in this test, and both must report "does
        ' not exist".
        ProcAct(objSession, "M", "does not exist", StrKeyCtl, StrKey)
        ProcAct(objSession, "Z", Nothing)
        ProcAct(objSession, "D", "does not exist", StrKeyCtl, StrKey)
        ProcAct(objSession, "Z", Nothing)
        ' The expected message is built from the key column. For the UI mapping row it reads
        ' "ScrId is required".
        ProcAct(objSession, "N", StrKeyCol & " is required", StrKeyCtl, "")

        ProcAct(objSession, "Z", Nothing)
        ProcAct(objSession, "N", Nothing, StrKeyCtl, StrKey)
        ' F posts no values, so the draft holds little more than the key. That is still enough for
        ' the later N on the same key to be refused, and D removes it afterwards.
        ProcAct(objSession, "F", "draft")
        ProcAct(objSession, "Z", Nothing)
        ProcAct(objSession, "N", "already exists", StrKeyCtl, StrKey)
        ProcAct(objSession, "Z", Nothing)
        ProcAct(objSession, "D", "deleted", StrKeyCtl, StrKey)
    End Sub

End Class
