Namespace WELNONO
    '----------------------------------------------------------------------------------------------------------------------
    'CLASS         : clsUIFunctions
    'PURPOSE       : Functions shared by the screens: the Get It jump to another screen
    '----------------------------------------------------------------------------------------------------------------------
    Public Class clsUIFunctions
        'Joins the parts of Session(<SCR>CALLED): ScrAcronym, ScrType, Mode, key values
        Private Shared ReadOnly StrGetItDelimiter As String = ChrW(167)

        Public Sub New()
        End Sub

        '----------------------------------------------------------------------------------------------------------------------
        'FUNCTION      : FnGetDelimiter
        'PURPOSE       : The separator of the given purpose ("GetIt": the parts of Session(<SCR>CALLED))
        '----------------------------------------------------------------------------------------------------------------------
        Public Function FnGetDelimiter(ByVal Purpose As String) As String
            Select Case UCase(Purpose)
                Case "GETIT"
                    Return StrGetItDelimiter
                Case Else
                    Throw New ArgumentException("No delimiter for the purpose " & Purpose)
            End Select
        End Function

        '----------------------------------------------------------------------------------------------------------------------
        'FUNCTION      : FnGetItCommon
        'PURPOSE       : Resolves the Get It code "<screen acronym> [<mode> [<key 1> <key 2> ...]]" (parts separated by
        '                blanks) from the menu rows. Nothing when the acronym is unknown or the mode is not one of the
        '                screen's access rights; else HasValues (-1), MnuId, ScreenId, MenuPath, AccessRights,
        '                ScrAcronym, ScrType, Mode, KeyFields (the keys joined with the GetIt delimiter), SplitLength
        '                (the number of parts) and PageType (the address, or a script opening it in a new window when a
        '                mode comes with a screen of type EV or N)
        '----------------------------------------------------------------------------------------------------------------------
        Public Function FnGetItCommon(ByVal Code As String, ByVal ScreenId As String, ByVal UserId As String, _
                                      ByVal JobRole As String) As Collection
            Dim StrParts() As String
            Dim dtMenu As DataTable
            Dim drScreens() As DataRow
            Dim drScreen As DataRow
            Dim StrMode As String = ""
            Dim StrKeyFields As String = ""
            Dim StrUrl As String
            Dim StrScrType As String
            Dim ColGetIt As New Collection
            Try
                StrParts = CStr(IIf(Code Is Nothing, "", Code)).Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
                If StrParts.Length = 0 Then Return Nothing

                dtMenu = OM_MainPage.FnGetMenuTable()
                drScreens = dtMenu.Select("ScrAcronym = '" & StrParts(0).Replace("'", "''") & "'")
                If drScreens.Length = 0 Then Return Nothing
                drScreen = drScreens(0)

                If StrParts.Length > 1 Then
                    StrMode = StrParts(1)
                    If StrMode.Length <> 1 OrElse InStr(CStr(drScreen("AccessRights")), StrMode) = 0 Then Return Nothing
                End If
                If StrParts.Length > 2 Then
                    StrKeyFields = String.Join(StrGetItDelimiter, StrParts, 2, StrParts.Length - 2)
                End If

                StrScrType = Trim(CStr(drScreen("ScrType")))
                StrUrl = OM_MainPage.FnMenuUrl(drScreen)
                If StrParts.Length > 1 AndAlso (UCase(StrScrType) = "EV" OrElse UCase(StrScrType) = "N") Then
                    StrUrl = "<SCRIPT language='javascript'>window.open('" & StrUrl & "');</SCRIPT>"
                End If

                ColGetIt.Add(-1, "HasValues")
                ColGetIt.Add(Trim(CStr(drScreen("MId"))), "MnuId")
                ColGetIt.Add(Trim(CStr(drScreen("ScrId"))), "ScreenId")
                ColGetIt.Add(Trim(CStr(drScreen("MenuPath"))), "MenuPath")
                ColGetIt.Add(Trim(CStr(drScreen("AccessRights"))), "AccessRights")
                ColGetIt.Add(Trim(CStr(drScreen("ScrAcronym"))), "ScrAcronym")
                ColGetIt.Add(StrScrType, "ScrType")
                ColGetIt.Add(StrMode, "Mode")
                ColGetIt.Add(StrKeyFields, "KeyFields")
                ColGetIt.Add(StrParts.Length, "SplitLength")
                ColGetIt.Add(StrUrl, "PageType")
                Return ColGetIt
            Catch
                Throw
            End Try
        End Function

        '----------------------------------------------------------------------------------------------------------------------
        'FUNCTION      : FnGetUnAuthorizedId
        'PURPOSE       : The key values a Get It jump handed to the screen (Session(<ScreenId>CALLED)) for the
        '                comma-separated KeyFields: (0) "True" when values came with the jump, then per field its
        '                name, its value and a message when it has none
        '----------------------------------------------------------------------------------------------------------------------
        Public Function FnGetUnAuthorizedId(ByVal UniqueId As String, ByVal ScreenId As String, ByVal KeyFields As String) As String()
            Dim StrFields() As String
            Dim StrCalled() As String = New String() {}
            Dim objCalled As Object
            Dim StrRetVal() As String
            Dim IntField As Integer
            Try
                StrFields = Split(KeyFields, ",")
                ReDim StrRetVal(StrFields.Length * 3)
                objCalled = System.Web.HttpContext.Current.Session(ScreenId & "CALLED")
                If Not objCalled Is Nothing Then
                    StrCalled = Split(CStr(objCalled), StrGetItDelimiter)
                End If
                StrRetVal(0) = CStr(StrCalled.Length > 3)
                For IntField = 0 To StrFields.Length - 1
                    StrRetVal(IntField * 3 + 1) = Trim(StrFields(IntField))
                    If IntField + 3 < StrCalled.Length Then
                        StrRetVal(IntField * 3 + 2) = StrCalled(IntField + 3)
                    Else
                        StrRetVal(IntField * 3 + 2) = ""
                    End If
                    If StrRetVal(IntField * 3 + 2) = "" Then
                        StrRetVal(IntField * 3 + 3) = "No value was handed to the screen for " & StrRetVal(IntField * 3 + 1)
                    Else
                        StrRetVal(IntField * 3 + 3) = ""
                    End If
                Next
                Return StrRetVal
            Catch
                Throw
            End Try
        End Function
    End Class
End Namespace
