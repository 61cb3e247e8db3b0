''' <summary>
''' The running host (start.sh): login, the anonymous redirect to it, and the Sequence Creator screen
''' driven through its toolbar as a browser does.
''' </summary>
Public Class HostTests

    Private Const StrSeqAdd As String = "/UL_SAMSequenceCreator_Add.aspx?ACR=NMDVFCARLZPHGUE&MID=SEQCR&SCR=SEQCR&MPT=SAM%3ESequence+Creator"

    Private Shared Function FnLogin(ByVal objSession As HttpSession, ByVal StrPassword As String) As String
        Return objSession.Submit("btnLogin", New Dictionary(Of String, String) From {{"txtUserId", "admin"}, {"txtPassword", StrPassword}})
    End Function

    <Fact>
    Public Sub Login_RightPassword_ListsTheScreens()
        Dim objSession As New HttpSession()
        objSession.GetPage("/UI_login.aspx")
        Dim StrHtml As String = FnLogin(objSession, "admin")
        Assert.Contains("Logged in as", StrHtml)
        Assert.Contains("UL_SAMSequenceCreator_Add.aspx?ACR=NMDVFCARLZPHGUE&amp;MID=SEQCR&amp;SCR=SEQCR", StrHtml)
    End Sub

    <Fact>
    Public Sub Login_WrongOrEmptyPassword_IsRefused()
        Dim objSession As New HttpSession()
        objSession.GetPage("/UI_login.aspx")
        Assert.Contains("Wrong user id or password", FnLogin(objSession, "nimda"))
        Assert.Contains("Enter the user id and the password", FnLogin(objSession, ""))
        Assert.DoesNotContain("Logged in as", objSession.GetPage("/UI_login.aspx"))
    End Sub

    <Fact>
    Public Sub Anonymous_IsSentToLogin_AndReturnedToTheScreen()
        Dim objSession As New HttpSession()
        objSession.GetPage(StrSeqAdd)
        objSession.FollowLinkUp()
        Assert.Contains("txtPassword", objSession.Html)
        FnLogin(objSession, "admin")
        Assert.Contains("UL_SAMSequenceCreator_Add.aspx", objSession.Url)
        Assert.Contains("Sequence Creator", objSession.Html)
        Assert.NotNull(objSession.FieldValue("TXTPurpose"))
    End Sub

    <Fact>
    Public Sub SequenceCreator_AddFetchModifyViewDelete()
        Dim objSession As HttpSession = HttpSession.LoggedIn()
        Dim StrKey As String = HttpSession.NewKey("T")
        objSession.GetPage(StrSeqAdd)

        ' Add: N with the key opens the fields, C saves the record.
        objSession.Toolbar("N", New Dictionary(Of String, String) From {{"TXTPurpose", StrKey}})
        Assert.Null(objSession.MessageText())
        objSession.Toolbar("C", New Dictionary(Of String, String) From {
            {"TXTLocation", "HO"}, {"TXTPrefix", "INV"}, {"TTNInitialVal", "1"}, {"TTNCurrentVal", "1"},
            {"TTNIncBy", "1"}, {"TTNMaximum", "9999"}, {"TTNFormatDigit", "4"}})
        Assert.Contains("confirmed", objSession.MessageText())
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
        Assert.Contains("does not exist", objSession.MessageText())
    End Sub

End Class
