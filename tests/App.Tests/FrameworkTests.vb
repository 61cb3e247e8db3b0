Imports WELNONO

Public Class FrameworkTests
    Public Sub New()
        ' The connection string is read from WELNONO_SQL and stored in the shared
        ' SQL_CONNECTION_STRING in the constructor. xUnit builds a new instance for each test, so
        ' every test sets it before it reaches the database.
        Dim StrCnn As String = Environment.GetEnvironmentVariable("WELNONO_SQL")
        ' A local server is used when the variable is unset or empty.
        If String.IsNullOrEmpty(StrCnn) Then StrCnn = "Data Source=127.0.0.1,14330;Initial Catalog=WELNONO;User ID=sa;Password=sa"
        SysAdmin.clsGeneral.SQL_CONNECTION_STRING = StrCnn
    End Sub

    <Fact>
    Public Sub RightsCheckAllowsTheSeedUser()
        ' Element 0 is "-1" when the rights check passes, and element 1 gives back the error XML
        ' that was passed in, unchanged.
        Dim StrRet() As String = New SAM.ClsSecurity().FuncisMnuValid("U1", "admin", "BOENT", "01/01/2024  10:00:00", "HO", "", "<ERRMSG></ERRMSG>")
        Assert.Equal("-1", StrRet(0))
        Assert.Equal("<ERRMSG></ERRMSG>", StrRet(1))
    End Sub

    <Fact>
    Public Sub RightsCheckRefusesAMenuWithoutRight()
        ' Any first element other than "-1" counts as a refusal. The returned XML must parse, must
        ' hold a non-empty ERRMSG/Validations/MSGVALUE, and must not contain the quote from the
        ' menu id anywhere.
        Dim StrRet() As String = New SAM.ClsSecurity().FuncisMnuValid("U1", "admin", "NO'RIGHT", "01/01/2024  10:00:00", "HO", "", "<ERRMSG></ERRMSG>")
        Assert.NotEqual("-1", StrRet(0))
        Dim XDoc As New XmlDocument
        XDoc.LoadXml(StrRet(1))
        Assert.NotEqual("", XDoc.SelectSingleNode("ERRMSG/Validations/MSGVALUE").InnerText)
        Assert.DoesNotContain("'", StrRet(1))
    End Sub

    <Fact>
    Public Sub ReadResourceFallsBackToTheDefaultLanguageThenToEmpty()
        Dim objTdll As New WELNONOFRW.FRW.TTDeveloper.StrManip
        ' There is no FR text for P038, so the default language is used, and a Nothing language
        ' gives the same text. A missing CAPTION entry and an unknown key both return an empty
        ' string.
        Assert.Equal(" Do You Want to Continue? ", objTdll.FNReadResource("P038", "FR", "MSG"))
        Assert.Equal(" Do You Want to Continue? ", objTdll.FNReadResource("P038", Nothing, "MSG"))
        Assert.Equal("", objTdll.FNReadResource("P038", "EN", "CAPTION"))
        Assert.Equal("", objTdll.FNReadResource("BOENT_NoSuchCaption", "EN", "CAPTION"))
    End Sub

    <Fact>
    Public Sub NumericValueIsZeroForEmptyOrNonNumericText()
        Dim objTxt As New TTtext.FRW.TTtext
        objTxt.Text = "1,234.5"
        ' The thousands separator is dropped. Empty text and text that is only partly numeric read
        ' as 0 rather than failing.
        Assert.Equal(1234.5, objTxt.NumericValue)
        objTxt.Text = ""
        Assert.Equal(0.0, objTxt.NumericValue)
        objTxt.Text = "12abc"
        Assert.Equal(0.0, objTxt.NumericValue)
    End Sub

    <Fact>
    Public Sub GetItResolvesScreenModeAndKeys()
        Dim objUI As New clsUIFunctions
        Dim StrDelim As String = objUI.FnGetDelimiter("GetIt")
        ' The double space still gives four parts: screen, mode and two keys. The keys come back
        ' joined by the GetIt delimiter, and HasValues is True read as an Integer.
        Dim ColGetIt As Collection = objUI.FnGetItCommon("BOENT  V OP01 X", "BRENT", "admin", "")
        Assert.Equal(-1, CInt(ColGetIt("HasValues")))
        Assert.Equal("BOENT", ColGetIt("ScreenId"))
        Assert.Equal("V", ColGetIt("Mode"))
        Assert.Equal("OP01" & StrDelim & "X", ColGetIt("KeyFields"))
        Assert.Equal(4, CInt(ColGetIt("SplitLength")))
        Assert.StartsWith("/UL_BusinessOperationsEntity_Add.aspx?ACR=NMDVFCARLZPHGUE&MID=BOENT&SCR=BOENT&MPT=SAM", CStr(ColGetIt("PageType")))
        ' A screen with no mode gives an empty Mode, while an unknown mode or an unknown screen
        ' gives Nothing.
        Assert.Equal("", objUI.FnGetItCommon("BOENT", "BRENT", "admin", "")("Mode"))
        Assert.Null(objUI.FnGetItCommon("BOENT Q", "BRENT", "admin", ""))
        Assert.Null(objUI.FnGetItCommon("NOSCREEN", "BRENT", "admin", ""))
    End Sub

    <Fact>
    Public Sub UpMenuOfAScreenIsItsParentAndTheTopHasNone()
        Dim objMnu As New OM_MainPage
        ' The up menu of BOENT is its parent SAM, a menu of type M. The top menu SAM returns a
        ' DataSet with no tables.
        Dim dsUp As DataSet = objMnu.FnGetUpMenuDetl("K", "BOENT", "admin", "")
        Assert.Equal("SAM", dsUp.Tables(0).Rows(0)("MId"))
        Assert.Equal("M", dsUp.Tables(0).Rows(0)("MnuType"))
        Assert.Equal(0, objMnu.FnGetUpMenuDetl("K", "SAM", "admin", "").Tables.Count)
    End Sub
End Class
