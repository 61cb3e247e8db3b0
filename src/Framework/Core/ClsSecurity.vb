Namespace WELNONO.SAM
    '----------------------------------------------------------------------------------------------------------------------
    'CLASS         : ClsSecurity
    'PURPOSE       : The rights check every screen runs on each request
    '----------------------------------------------------------------------------------------------------------------------
    Public Class ClsSecurity
        Public Sub New()
        End Sub

        '----------------------------------------------------------------------------------------------------------------------
        'FUNCTION      : FuncisMnuValid
        'PURPOSE       : Checks the user's right to the menu (SysAdmin.clsSysUserRight, procedure UserRightManagement:
        '                a right of the user or of one of the user's groups).
        '                Returns (0) "-1" and (1) ErrMsg when allowed, else (0) "0" and (1) an ERRMSG Validations message
        '----------------------------------------------------------------------------------------------------------------------
        Public Function FuncisMnuValid(ByVal UniqueId As String, ByVal UserId As String, ByVal MenuId As String, _
                                       ByVal DateTime As String, ByVal BranchId As String, ByVal JobRole As String, _
                                       ByVal ErrMsg As String) As String()
            Dim StrRetVal(1) As String
            Dim objUserRight As New SysAdmin.clsSysUserRight
            Dim blnAllowed As Boolean
            Try
                objUserRight.cnnCls = WELNONO.Global_asax.FnGetConnection()
                Try
                    objUserRight.UserId = UserId
                    objUserRight.RightId = MenuId
                    blnAllowed = objUserRight.CheckUserRight()
                Finally
                    objUserRight.cnnCls.Close()
                End Try
                If blnAllowed Then
                    StrRetVal(0) = "-1"
                    StrRetVal(1) = ErrMsg
                Else
                    StrRetVal(0) = "0"
                    StrRetVal(1) = "<ERRMSG><Validations><MSGVALUE>User " & FnMsgText(UserId) & _
                                   " has no right to the screen " & FnMsgText(MenuId) & "</MSGVALUE></Validations></ERRMSG>"
                End If
                Return StrRetVal
            Catch
                Throw
            End Try
        End Function

        '----------------------------------------------------------------------------------------------------------------------
        'FUNCTION      : FnMsgText
        'PURPOSE       : A value made fit for MSGVALUE, which the screen also puts into a quoted script string
        '----------------------------------------------------------------------------------------------------------------------
        Private Function FnMsgText(ByVal Value As String) As String
            Dim StrText As String = CStr(IIf(Value Is Nothing, "", Value))
            StrText = StrText.Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;")
            Return StrText.Replace("'", "").Replace("\", "").Replace(vbCr, " ").Replace(vbLf, " ")
        End Function
    End Class
End Namespace
