''' <summary>
''' A browser-like session against the running host: cookies, the current page, its form fields, and
''' postbacks the way the screens' script makes them (__EVENTTARGET = a hidden server button).
''' The base URL comes from env WELNONO_URL, else http://127.0.0.1:8080.
''' </summary>
Public Class HttpSession

    Private ReadOnly objClient As System.Net.Http.HttpClient

    Public Property Url As String
    Public Property Html As String

    Public Shared ReadOnly Property BaseUrl As String
        Get
            Dim StrUrl As String = Environment.GetEnvironmentVariable("WELNONO_URL")
            If String.IsNullOrEmpty(StrUrl) Then StrUrl = "http://127.0.0.1:8080"
            Return StrUrl.TrimEnd("/"c)
        End Get
    End Property

    Public Sub New()
        Dim objHandler As New System.Net.Http.HttpClientHandler()
        objHandler.CookieContainer = New System.Net.CookieContainer()
        objHandler.AllowAutoRedirect = True
        objClient = New System.Net.Http.HttpClient(objHandler)
        objClient.Timeout = TimeSpan.FromMinutes(3)
    End Sub

    ''' <summary>GETs a path of the site (or an absolute URL), as a link or FnLinkUp from referer does.</summary>
    Public Function GetPage(ByVal StrPath As String, Optional ByVal StrReferer As String = Nothing) As String
        Dim objReq As New System.Net.Http.HttpRequestMessage(System.Net.Http.HttpMethod.Get, FnAbsolute(StrPath))
        If Not StrReferer Is Nothing Then objReq.Headers.Referrer = New Uri(StrReferer)
        Return FnSend(objReq)
    End Function

    ''' <summary>Follows the FnLinkUp('url') that a script of the current page runs, with the page as referrer.</summary>
    Public Function FollowLinkUp() As String
        Dim StrUrl As String = Nothing
        For Each objScript As System.Text.RegularExpressions.Match In FnMatches(Html, "<script\b[^>]*>(.*?)</script>")
            For Each objLink As System.Text.RegularExpressions.Match In FnMatches(objScript.Groups(1).Value, "FnLinkUp\('([^']*)'\)")
                StrUrl = objLink.Groups(1).Value
            Next
        Next
        If StrUrl Is Nothing Then Throw New InvalidOperationException("no FnLinkUp on " & Url)
        Return GetPage(StrUrl, Url)
    End Function

    ''' <summary>
    ''' The fields a browser posts for the current page's form, in document order: inputs that are not
    ''' disabled and not buttons (checkboxes and radios only when checked), selects and textareas.
    ''' </summary>
    Public Function Fields() As List(Of KeyValuePair(Of String, String))
        Dim lstFields As New List(Of KeyValuePair(Of String, String))
        For Each StrControl() As String In FnControls()
            If StrControl(2) = "" Then lstFields.Add(New KeyValuePair(Of String, String)(StrControl(0), StrControl(1)))
        Next
        Return lstFields
    End Function

    ''' <summary>The value the current page shows in a field (disabled or not), or Nothing.</summary>
    Public Function FieldValue(ByVal StrName As String) As String
        For Each StrControl() As String In FnControls()
            If StrControl(0) = StrName Then Return StrControl(1)
        Next
        Return Nothing
    End Function

    ' The form controls of the current page that carry a value: {name, value, "disabled" or ""}.
    Private Function FnControls() As List(Of String())
        Dim lstControls As New List(Of String())
        For Each objTag As System.Text.RegularExpressions.Match In FnMatches(Html, "<(?:input\b((?:[^>""']|""[^""]*""|'[^']*')*)>|(select|textarea)\b((?:[^>""']|""[^""]*""|'[^']*')*)>(.*?)</\2>)")
            Dim StrKind As String = If(objTag.Groups(2).Success, objTag.Groups(2).Value.ToLower, "input")
            Dim dicAttr As Dictionary(Of String, String) = FnAttributes(objTag.Groups(1).Value & objTag.Groups(3).Value)
            If Not dicAttr.ContainsKey("name") Then Continue For
            Dim StrValue As String = Nothing
            Select Case StrKind
                Case "input"
                    Dim StrType As String = If(dicAttr.ContainsKey("type"), dicAttr("type").ToLower, "text")
                    If StrType = "button" Or StrType = "submit" Or StrType = "image" Or StrType = "reset" Then Continue For
                    If (StrType = "checkbox" Or StrType = "radio") And Not dicAttr.ContainsKey("checked") Then Continue For
                    StrValue = If(dicAttr.ContainsKey("value"), dicAttr("value"), If(StrType = "checkbox", "on", ""))
                Case "select"
                    For Each objOption As System.Text.RegularExpressions.Match In FnMatches(objTag.Groups(4).Value, "<option\b((?:[^>""']|""[^""]*""|'[^']*')*)>([^<]*)")
                        Dim dicOpt As Dictionary(Of String, String) = FnAttributes(objOption.Groups(1).Value)
                        Dim StrOpt As String = If(dicOpt.ContainsKey("value"), dicOpt("value"), System.Net.WebUtility.HtmlDecode(objOption.Groups(2).Value))
                        If StrValue Is Nothing Or dicOpt.ContainsKey("selected") Then StrValue = StrOpt
                    Next
                    If StrValue Is Nothing Then Continue For
                Case "textarea"
                    StrValue = System.Net.WebUtility.HtmlDecode(objTag.Groups(4).Value)
            End Select
            lstControls.Add(New String() {dicAttr("name"), StrValue, If(dicAttr.ContainsKey("disabled"), "disabled", "")})
        Next
        Return lstControls
    End Function

    ''' <summary>Posts the form back with StrTarget as __EVENTTARGET and the given fields changed.</summary>
    Public Function PostBack(ByVal StrTarget As String, Optional ByVal dicValues As IDictionary(Of String, String) = Nothing) As String
        Dim lstFields As List(Of KeyValuePair(Of String, String)) = Fields()
        Dim dicAll As New Dictionary(Of String, String)
        If Not dicValues Is Nothing Then
            For Each objPair In dicValues
                dicAll(objPair.Key) = objPair.Value
            Next
        End If
        dicAll("__EVENTTARGET") = StrTarget
        dicAll("__EVENTARGUMENT") = ""
        Return FnPost(lstFields, dicAll)
    End Function

    ''' <summary>Submits the form through a submit button (asp:Button), with the given fields changed.</summary>
    Public Function Submit(ByVal StrButton As String, ByVal dicValues As IDictionary(Of String, String)) As String
        Dim dicAll As New Dictionary(Of String, String)(dicValues)
        Dim objMatch As System.Text.RegularExpressions.Match = FnMatch(Html, "<input\b(?:[^>""']|""[^""]*""|'[^']*')*\bname=""" & System.Text.RegularExpressions.Regex.Escape(StrButton) & """(?:[^>""']|""[^""]*""|'[^']*')*>")
        Dim dicAttr As Dictionary(Of String, String) = FnAttributes(objMatch.Value)
        dicAll(StrButton) = If(dicAttr.ContainsKey("value"), dicAttr("value"), "")
        Return FnPost(Fields(), dicAll)
    End Function

    ''' <summary>Presses a toolbar letter: ToolTxt = the letter, posted through btnToolHidden.</summary>
    Public Function Toolbar(ByVal StrLetter As String, Optional ByVal dicValues As IDictionary(Of String, String) = Nothing) As String
        Dim dicAll As New Dictionary(Of String, String)
        If Not dicValues Is Nothing Then dicAll = New Dictionary(Of String, String)(dicValues)
        dicAll("PrevToolTxt") = FieldValue("ToolTxt")
        dicAll("ToolTxt") = StrLetter
        Return PostBack("btnToolHidden", dicAll)
    End Function

    ''' <summary>Closes the message box: HdnErrMsgvalue = the answer ("" for OK, "Y", "N"), posted through btnHdnErrMsg.</summary>
    Public Function AnswerMessage(Optional ByVal StrAnswer As String = "") As String
        Return PostBack("btnHdnErrMsg", New Dictionary(Of String, String) From {{"HdnErrMsgvalue", StrAnswer}})
    End Function

    ''' <summary>The text of the message box the current page opens (MSGVALUE of its FnDispMsg call), or Nothing.</summary>
    Public Function MessageText() As String
        Dim objMatch As System.Text.RegularExpressions.Match = FnMatch(Html, "FnDispMsg\('((?:[^'\\]|\\.)*)'")
        If Not objMatch.Success Then Return Nothing
        Dim StrXml As String = System.Text.RegularExpressions.Regex.Unescape(objMatch.Groups(1).Value)
        Dim objValue As System.Text.RegularExpressions.Match = FnMatch(StrXml, "<MSGVALUE>(.*?)</MSGVALUE>")
        Return If(objValue.Success, System.Net.WebUtility.HtmlDecode(objValue.Groups(1).Value), "")
    End Function

    ''' <summary>
    ''' The list that G, U or H opens (TTScript.js FnGHUList): the form's fields with PAGE and ACT posted to
    ''' /Includes/TTList.ashx; its XML. The current page stays.
    ''' </summary>
    Public Function GHUList(ByVal StrLetter As String, Optional ByVal dicValues As IDictionary(Of String, String) = Nothing) As String
        Dim dicAll As New Dictionary(Of String, String)
        If Not dicValues Is Nothing Then dicAll = New Dictionary(Of String, String)(dicValues)
        dicAll("PAGE") = New Uri(Url).AbsolutePath
        dicAll("ACT") = StrLetter
        Dim objReq As New System.Net.Http.HttpRequestMessage(System.Net.Http.HttpMethod.Post, FnAbsolute("/Includes/TTList.ashx"))
        objReq.Content = FnBody(Fields(), dicAll)
        Using objResp As System.Net.Http.HttpResponseMessage = objClient.SendAsync(objReq).Result
            Return objResp.Content.ReadAsStringAsync().Result
        End Using
    End Function

    ''' <summary>Picks the row StrId of that list, or closes it without a pick (Nothing), posted through btnGHUHidden.</summary>
    Public Function GHUPick(ByVal StrLetter As String, ByVal StrId As String) As String
        Return PostBack("btnGHUHidden", New Dictionary(Of String, String) From {
            {"PrevToolTxt", FieldValue("ToolTxt")}, {"ToolTxt", StrLetter}, {"HDN_HDU_PK_ID", If(StrId, "")},
            {"HdnErrMsgvalue", If(StrId Is Nothing, "1", "")}})
    End Function

    ''' <summary>A new session logged in as the seed user (admin/admin), on StrPage when one is given.</summary>
    Public Shared Function LoggedIn(Optional ByVal StrPage As String = Nothing) As HttpSession
        Dim objSession As New HttpSession()
        objSession.GetPage("/UI_login.aspx")
        objSession.Submit("btnLogin", New Dictionary(Of String, String) From {{"txtUserId", "admin"}, {"txtPassword", "admin"}})
        If StrPage IsNot Nothing Then objSession.GetPage(StrPage)
        Return objSession
    End Function

    ''' <summary>Presses a toolbar letter and checks the message the page shows (Nothing: none), then closes it.</summary>
    Public Sub Act(ByVal StrLetter As String, ByVal StrMsg As String, Optional ByVal dicValues As IDictionary(Of String, String) = Nothing)
        Toolbar(StrLetter, dicValues)
        If StrMsg Is Nothing Then
            Assert.Null(MessageText())
        Else
            Assert.Contains(StrMsg, MessageText())
            AnswerMessage()
        End If
    End Sub

    ''' <summary>A key value unique to this run: StrPrefix and the clock's ticks.</summary>
    Public Shared Function NewKey(ByVal StrPrefix As String) As String
        Return StrPrefix & DateTime.Now.Ticks.ToString().Substring(8)
    End Function

    ''' <summary>Grid XML of the given rows (each the inner XML of one ROW).</summary>
    Public Shared Function GridRows(ByVal ParamArray StrRows() As String) As String
        Return "<ROWS>" & String.Concat(StrRows.Select(Function(r) "<ROW>" & r & "</ROW>")) & "</ROWS>"
    End Function

    Private Function FnPost(ByVal lstFields As List(Of KeyValuePair(Of String, String)), ByVal dicValues As Dictionary(Of String, String)) As String
        Dim objAction As System.Text.RegularExpressions.Match = FnMatch(Html, "<form\b[^>]*\baction=""([^""]*)""")
        Dim StrAction As String = If(objAction.Success, System.Net.WebUtility.HtmlDecode(objAction.Groups(1).Value), Url)
        Dim objReq As New System.Net.Http.HttpRequestMessage(System.Net.Http.HttpMethod.Post, New Uri(New Uri(Url), StrAction))
        objReq.Headers.Referrer = New Uri(Url)
        objReq.Content = FnBody(lstFields, dicValues)
        Return FnSend(objReq)
    End Function

    ' A form body: lstFields in order, each with the value dicValues gives it, then the rest of dicValues.
    Private Shared Function FnBody(ByVal lstFields As List(Of KeyValuePair(Of String, String)), _
                                   ByVal dicValues As Dictionary(Of String, String)) As System.Net.Http.StringContent
        Dim objBody As New System.Text.StringBuilder
        Dim dicLeft As New Dictionary(Of String, String)(dicValues)
        For Each objField In lstFields
            Dim StrValue As String = objField.Value
            If dicLeft.ContainsKey(objField.Key) Then
                StrValue = dicLeft(objField.Key)
                dicLeft.Remove(objField.Key)
            End If
            FnAppend(objBody, objField.Key, StrValue)
        Next
        For Each objPair In dicLeft
            FnAppend(objBody, objPair.Key, objPair.Value)
        Next
        Return New System.Net.Http.StringContent(objBody.ToString, System.Text.Encoding.UTF8, "application/x-www-form-urlencoded")
    End Function

    Private Shared Sub FnAppend(ByVal objBody As System.Text.StringBuilder, ByVal StrName As String, ByVal StrValue As String)
        If objBody.Length > 0 Then objBody.Append("&")
        objBody.Append(System.Web.HttpUtility.UrlEncode(StrName)).Append("=").Append(System.Web.HttpUtility.UrlEncode(If(StrValue, "")))
    End Sub

    Private Function FnSend(ByVal objReq As System.Net.Http.HttpRequestMessage) As String
        Using objResp As System.Net.Http.HttpResponseMessage = objClient.SendAsync(objReq).Result
            Url = objResp.RequestMessage.RequestUri.ToString
            Html = objResp.Content.ReadAsStringAsync().Result
            If Not objResp.IsSuccessStatusCode Then
                Throw New InvalidOperationException(CInt(objResp.StatusCode) & " from " & Url & ": " & Html)
            End If
        End Using
        Return Html
    End Function

    Private Shared Function FnAbsolute(ByVal StrPath As String) As String
        If StrPath.StartsWith("http://") Or StrPath.StartsWith("https://") Then Return StrPath
        Return BaseUrl & "/" & StrPath.TrimStart("/"c)
    End Function

    ' Regular expressions here are case-insensitive and let . match newlines.
    Private Shared Function FnMatch(ByVal StrInput As String, ByVal StrPattern As String) As System.Text.RegularExpressions.Match
        Return System.Text.RegularExpressions.Regex.Match(StrInput, StrPattern, RegexOpts)
    End Function

    Private Shared Function FnMatches(ByVal StrInput As String, ByVal StrPattern As String) As System.Text.RegularExpressions.MatchCollection
        Return System.Text.RegularExpressions.Regex.Matches(StrInput, StrPattern, RegexOpts)
    End Function

    Private Const RegexOpts As System.Text.RegularExpressions.RegexOptions = _
        System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Singleline

    Private Shared Function FnAttributes(ByVal StrTag As String) As Dictionary(Of String, String)
        Dim dicAttr As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        For Each objAttr As System.Text.RegularExpressions.Match In FnMatches(StrTag, "([\w:$-]+)(?:\s*=\s*(?:""([^""]*)""|'([^']*)'|([^\s>]+)))?")
            Dim StrName As String = objAttr.Groups(1).Value
            Dim StrValue As String = objAttr.Groups(2).Value & objAttr.Groups(3).Value & objAttr.Groups(4).Value
            If Not dicAttr.ContainsKey(StrName) Then dicAttr(StrName) = System.Net.WebUtility.HtmlDecode(StrValue)
        Next
        Return dicAttr
    End Function

End Class
