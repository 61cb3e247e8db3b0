''' <summary>
''' The running host (start.sh): login, the anonymous redirect to it, and the Sequence Creator screen
''' driven through its toolbar as a browser does.
''' </summary>
Public Class HostTests

    ''' <summary>
    ''' Most tests start from this add-page URL. MPT carries the menu path URL-encoded.
    ''' </summary>
    Private Const StrSeqAdd As String = "/UL_SAMSequenceCreator_Add.aspx?ACR=NMDVFCARLZPHGUE&MID=SEQCR&SCR=SEQCR&MPT=SAM%3ESequence+Creator"

    Private Shared Function FnLogin(ByVal objSession As HttpSession, ByVal StrPassword As String) As String
        ' Posts the login form through btnLogin, always as admin, and returns the HTML of the
        ' reply.
        Return objSession.Submit("btnLogin", New Dictionary(Of String, String) From {{"txtUserId", "admin"}, {"txtPassword", StrPassword}})
    End Function

    <Fact>
    Public Sub Login_RightPassword_ListsTheScreens()
        Dim objSession As New HttpSession()
        ' The login page is loaded first, so that FnLogin posts from it.
        objSession.GetPage("/UI_login.aspx")
        Dim StrHtml As String = FnLogin(objSession, "admin")
        Assert.Contains("Logged in as", StrHtml)
        ' The screen link appears in the page HTML-encoded, with &amp; between the query
        ' parameters.
        Assert.Contains("UL_SAMSequenceCreator_Add.aspx?ACR=NMDVFCARLZPHGUE&amp;MID=SEQCR&amp;SCR=SEQCR", StrHtml)
    End Sub

    <Fact>
    Public Sub Login_WrongOrEmptyPassword_IsRefused()
        Dim objSession As New HttpSession()
        objSession.GetPage("/UI_login.aspx")
        ' A wrong password and an empty one each get their own message.
        Assert.Contains("Wrong user id or password", FnLogin(objSession, "nimda"))
        Assert.Contains("Enter the user id and the password", FnLogin(objSession, ""))
        ' After both refusals, reloading the login page still shows no logged-in user.
        Assert.DoesNotContain("Logged in as", objSession.GetPage("/UI_login.aspx"))
    End Sub

    <Fact>
    Public Sub Anonymous_IsSentToLogin_AndReturnedToTheScreen()
        Dim objSession As New HttpSession()
        ' An anonymous request to the screen is answered with a link up to the login page, which
        ' FollowLinkUp follows.
        objSession.GetPage(StrSeqAdd)
        objSession.FollowLinkUp()
        Assert.Contains("txtPassword", objSession.Html)
        FnLogin(objSession, "admin")
        ' After the login the session is back on the screen it first asked for, with its fields
        ' present.
        Assert.Contains("UL_SAMSequenceCreator_Add.aspx", objSession.Url)
        Assert.Contains("Sequence Creator", objSession.Html)
        Assert.NotNull(objSession.FieldValue("TXTPurpose"))
    End Sub

    <Fact>
    Public Sub SequenceCreator_AddFetchModifyViewDelete()
        Dim objSession As HttpSession = HttpSession.LoggedIn()
        ' The key from NewKey names the record that this test adds, changes and finally deletes.
        Dim StrKey As String = HttpSession.NewKey("T")
        objSession.GetPage(StrSeqAdd)

        ' Add: N with the key opens the fields, C saves the record.
        objSession.Toolbar("N", New Dictionary(Of String, String) From {{"TXTPurpose", StrKey}})
        ' N with a new key opens the fields without any message.
        Assert.Null(objSession.MessageText())
        objSession.Toolbar("C", New Dictionary(Of String, String) From {
            {"TXTLocation", "HO"}, {"TXTPrefix", "INV"}, {"TTNInitialVal", "1"}, {"TTNCurrentVal", "1"},
            {"TTNIncBy", "1"}, {"TTNMaximum", "9999"}, {"TTNFormatDigit", "4"}})
        Assert.Contains("confirmed", objSession.MessageText())
        ' The message is answered before the next toolbar action.
        objSession.AnswerMessage()

        ' Adding the same key again is refused.
        objSession.Toolbar("Z")
        objSession.Toolbar("N", New Dictionary(Of String, String) From {{"TXTPurpose", StrKey}})
        Assert.Contains("already exists", objSession.MessageText())
        objSession.AnswerMessage()

        ' Fetch and modify: M with the key shows the record, F keeps the change as a draft.
        objSession.Toolbar("Z")
        objSession.Toolbar("M", New Dictionary(Of String, String) From {{"TXTPurpose", StrKey}})
        Assert.Equal("INV", objSession.FieldValue("TXTPrefix"))
        Assert.Equal("9999", objSession.FieldValue("TTNMaximum"))
        ' Only the prefix changes. The report at 623 shows REC, which proves the draft was stored.
        objSession.Toolbar("F", New Dictionary(Of String, String) From {{"TXTPrefix", "REC"}})
        Assert.Contains("draft", objSession.MessageText())
        objSession.AnswerMessage()

        ' Print: P opens the report viewer with the stored record.
        Assert.Contains("window.open('/Includes/TTReport.aspx'", objSession.Toolbar("P"))
        Assert.Contains("<td>REC</td>", objSession.GetPage("/Includes/TTReport.aspx"))
        objSession.GetPage(StrSeqAdd)

        ' View: V opens the view page with the stored record; Z there returns to an empty entry page.
        objSession.Toolbar("Z")
        objSession.Toolbar("V", New Dictionary(Of String, String) From {{"TXTPurpose", StrKey}})
        ' V moves to the View page. Z there comes back to the add page with empty fields.
        Assert.Contains("UL_SAMSequenceCreator_View.aspx", objSession.Url)
        Assert.Equal(StrKey, objSession.FieldValue("TXTPurpose"))
        Assert.Equal("REC", objSession.FieldValue("TXTPrefix"))
        objSession.Toolbar("Z")
        Assert.Contains("UL_SAMSequenceCreator_Add.aspx", objSession.Url)
        Assert.Equal("", objSession.FieldValue("TXTPrefix"))

        ' Delete: D with the key removes it; fetching it afterwards fails.
        objSession.Toolbar("D", New Dictionary(Of String, String) From {{"TXTPurpose", StrKey}})
        Assert.Contains("deleted", objSession.MessageText())
        objSession.AnswerMessage()
        objSession.Toolbar("Z")
        objSession.Toolbar("M", New Dictionary(Of String, String) From {{"TXTPurpose", StrKey}})
        ' After the delete, fetching the same key reports that it does not exist.
        Assert.Contains("does not exist", objSession.MessageText())
    End Sub

    ' A postback after the session ended (logged out in another tab) runs no toolbar action: the record stays.
    <Fact>
    Public Sub EndedSession_RunsNoToolbarAction()
        Dim objSession As HttpSession = HttpSession.LoggedIn(StrSeqAdd)
        Dim dicKey As New Dictionary(Of String, String) From {{"TXTPurpose", HttpSession.NewKey("E")}}
        objSession.Act("N", Nothing, dicKey)
        ' Act is given the same message words (confirmed, draft) that the test above checks after
        ' C and F.
        objSession.Act("C", "confirmed", New Dictionary(Of String, String) From {{"TXTPrefix", "EMP"}})
        objSession.Toolbar("Z")
        Dim StrUrl As String = objSession.Url, StrHtml As String = objSession.Html
        objSession.GetPage("/UI_login.aspx?LOGOUT=Y")
        ' The page from before the logout is put back, so that D posts from a screen whose session
        ' has ended.
        objSession.Url = StrUrl
        objSession.Html = StrHtml
        ' The reply is a link up to the login page instead of a delete.
        Assert.Contains("FnLinkUp('/UI_login.aspx')", objSession.Toolbar("D", dicKey))

        objSession = HttpSession.LoggedIn(StrSeqAdd)
        objSession.Act("M", Nothing, dicKey)
        ' After a new login, M still finds the record with prefix EMP.
        Assert.Equal("EMP", objSession.FieldValue("TXTPrefix"))
    End Sub

    ' Print: an empty grid reads "no rows"; grid rows stand under their column names, empty cells kept.
    <Fact>
    Public Sub Print_EmptyAndSparseGrids()
        Dim objSession As HttpSession = HttpSession.LoggedIn(StrSeqAdd)
        Dim dicKey As New Dictionary(Of String, String) From {{"TXTPurpose", HttpSession.NewKey("P")}}
        objSession.Act("N", Nothing, dicKey)
        objSession.Act("C", "confirmed", New Dictionary(Of String, String) From {{"TXTPrefix", "EMP"}})
        objSession.Toolbar("P")
        Dim StrReport As String = objSession.GetPage("/Includes/TTReport.aspx")
        ' A grid with no rows is reported as its name followed by "no rows".
        Assert.Contains("<th>GRDItems_GrdXml</th><td>no rows</td>", StrReport)

        objSession.GetPage(StrSeqAdd)
        objSession.Act("M", Nothing, dicKey)
        objSession.Act("F", "draft", New Dictionary(Of String, String) From {
            {"GRDGRDItems", HttpSession.GridRows("<Location>HO</Location><CurrentVal>5</CurrentVal>", "<PresentYear>2024</PresentYear>")}})
        objSession.Toolbar("P")
        StrReport = objSession.GetPage("/Includes/TTReport.aspx")
        ' The header is the union of the columns in the order first seen, and each row leaves
        ' empty cells for the columns it lacks.
        Assert.Contains("<tr><th>Location</th><th>CurrentVal</th><th>PresentYear</th></tr>" &
                        "<tr><td>HO</td><td>5</td><td></td></tr><tr><td></td><td></td><td>2024</td></tr>", StrReport)
    End Sub

    ' Draft after Cancel is refused: the screen holds no record that Add or a fetch put there; the stored one stays.
    <Fact>
    Public Sub SaveAfterCancel_IsRefused_AndTheRecordStays()
        Dim objSession As HttpSession = HttpSession.LoggedIn(StrSeqAdd)
        Dim dicKey As New Dictionary(Of String, String) From {{"TXTPurpose", HttpSession.NewKey("K")}}
        objSession.Act("N", Nothing, dicKey)
        objSession.Act("C", "confirmed", New Dictionary(Of String, String) From {
            {"TXTPrefix", "KEEP"}, {"TTNMaximum", "77"}, {"GRDGRDItems", HttpSession.GridRows("<Location>HO</Location>")}})
        objSession.Toolbar("Z")
        ' F after Z with only the key is refused with this message.
        objSession.Act("F", "Add or fetch a record before saving it", dicKey)
        objSession.Toolbar("Z")
        objSession.Act("M", Nothing, dicKey)
        ' M shows the stored prefix, maximum and grid row unchanged.
        Assert.Equal("KEEP", objSession.FieldValue("TXTPrefix"))
        Assert.Equal("77", objSession.FieldValue("TTNMaximum"))
        Assert.Contains("<Location>HO</Location>", objSession.FieldValue("GRDGRDItems"))
    End Sub

    ' A screen opened from the menu starts afresh, also after its View page was left by Home.
    <Fact>
    Public Sub ScreenFromMenu_AfterItsViewPage_StartsAfresh()
        Dim objSession As HttpSession = HttpSession.LoggedIn(StrSeqAdd)
        Dim dicKey As New Dictionary(Of String, String) From {{"TXTPurpose", HttpSession.NewKey("V")}}
        objSession.Act("N", Nothing, dicKey)
        objSession.Act("C", "confirmed", New Dictionary(Of String, String) From {{"TXTPrefix", "OLD"}})
        objSession.Toolbar("Z")
        objSession.Toolbar("V", dicKey)
        Assert.Contains("UL_SAMSequenceCreator_View.aspx", objSession.Url)
        ' The View page is left through the login page and then the menu link, with each request
        ' given the URL before it.
        objSession.GetPage("/UI_login.aspx", objSession.Url)
        objSession.GetPage(StrSeqAdd, objSession.Url)
        ' The add page opens empty and does not carry over the record shown on the View page.
        Assert.Equal("", objSession.FieldValue("TXTPurpose"))
        Assert.Equal("", objSession.FieldValue("TXTPrefix"))
    End Sub

    ' Get Draft lists the screen's drafts; a pick loads that record, closing the list sets the toolbar back to Z.
    <Fact>
    Public Sub GetDraftList_PickLoadsTheRecord_CloseResetsTheToolbar()
        Dim objSession As HttpSession = HttpSession.LoggedIn(StrSeqAdd)
        Dim StrKeys() As String = {HttpSession.NewKey("GA"), HttpSession.NewKey("GB")}
        For Each StrKey As String In StrKeys
            objSession.Act("N", Nothing, New Dictionary(Of String, String) From {{"TXTPurpose", StrKey}})
            objSession.Act("F", "draft", New Dictionary(Of String, String) From {{"TXTPrefix", StrKey.Substring(0, 2)}})
            objSession.Toolbar("Z")
        Next
        Dim StrList As String = objSession.GHUList("G")
        ' Each row of the list uses the key as its ID and shows status D and admin as the user who
        ' changed it.
        Assert.Contains("<ROW ID=""" & StrKeys(0) & """><Purpose>" & StrKeys(0) & "</Purpose><RecStatus>D</RecStatus><ModifiedBy>admin</ModifiedBy>", StrList)
        Assert.Contains("<ROW ID=""" & StrKeys(1) & """>", StrList)

        objSession.GHUPick("G", StrKeys(1))
        Assert.Equal(StrKeys(1), objSession.FieldValue("TXTPurpose"))
        Assert.Equal("GB", objSession.FieldValue("TXTPrefix"))
        ' Picking a draft leaves the history id field empty.
        Assert.Equal("", objSession.FieldValue("HDN_HDU_PK_ID"))

        objSession.Toolbar("Z")
        ' Closing the list with no pick sets the toolbar text back to Z.
        objSession.GHUPick("U", Nothing)
        Assert.Equal("Z", objSession.FieldValue("ToolTxt"))
    End Sub

    ' History lists the earlier versions of the typed record (of all records with no key); a pick loads that version.
    <Fact>
    Public Sub HistoryList_PickLoadsTheOlderVersion()
        Dim objSession As HttpSession = HttpSession.LoggedIn(StrSeqAdd)
        Dim dicKey As New Dictionary(Of String, String) From {{"TXTPurpose", HttpSession.NewKey("H")}}
        objSession.Act("N", Nothing, dicKey)
        objSession.Act("C", "confirmed", New Dictionary(Of String, String) From {{"TXTPrefix", "V1"}})
        ' V1 is confirmed and then saved twice more as drafts, V2 and V3.
        For Each StrPrefix As String In {"V2", "V3"}
            objSession.Toolbar("Z")
            objSession.Act("M", Nothing, dicKey)
            objSession.Act("F", "draft", New Dictionary(Of String, String) From {{"TXTPrefix", StrPrefix}})
        Next
        objSession.Toolbar("Z")
        Dim StrIds As New List(Of String)
        ' Collects the numeric row IDs from the history of this key. Two earlier versions are
        ' expected.
        For Each objId As System.Text.RegularExpressions.Match In System.Text.RegularExpressions.Regex.Matches(objSession.GHUList("H", dicKey), "ID=""(\d+)""")
            StrIds.Add(objId.Groups(1).Value)
        Next
        Assert.Equal(2, StrIds.Count)
        ' With no key, the history lists all records, and this one is among them.
        Assert.Contains(">" & dicKey("TXTPurpose") & "<", objSession.GHUList("H"))

        ' Picking the second ID loads the first version, V1.
        objSession.GHUPick("H", StrIds(1))
        Assert.Equal(dicKey("TXTPurpose"), objSession.FieldValue("TXTPurpose"))
        Assert.Equal("V1", objSession.FieldValue("TXTPrefix"))
    End Sub

End Class
