Namespace WELNONOFRW.FRW.TTErrorHandler
    '----------------------------------------------------------------------------------------------------------------------
    'CLASS         : ErrorHandler
    'PURPOSE       : The error handler object every screen holds
    '----------------------------------------------------------------------------------------------------------------------
    Public Class ErrorHandler
        Public Sub New()
        End Sub
    End Class

    '----------------------------------------------------------------------------------------------------------------------
    'CLASS         : ExceptionManager
    'PURPOSE       : Publishes the exceptions the screens catch to the error log file
    '----------------------------------------------------------------------------------------------------------------------
    Public Class ExceptionManager
        '----------------------------------------------------------------------------------------------------------------------
        'PROCEDURE     : Publish
        'PURPOSE       : Writes the exception (type, message, stack) to the log; it never throws, it runs in Catch blocks
        '----------------------------------------------------------------------------------------------------------------------
        Public Shared Sub Publish(ByVal ex As Exception)
            Try
                If Not ex Is Nothing Then
                    SysAdmin.clsGeneral.WriteErrLogFile(ex.ToString())
                End If
            Catch
            End Try
        End Sub
    End Class

    '----------------------------------------------------------------------------------------------------------------------
    'CLASS         : TTException
    'PURPOSE       : Builds the text the error page shows
    '----------------------------------------------------------------------------------------------------------------------
    Public Class TTException
        '----------------------------------------------------------------------------------------------------------------------
        'FUNCTION      : GetErrMsg
        'PURPOSE       : "Error <number>: <description>"; the exception's message when there is no description
        '----------------------------------------------------------------------------------------------------------------------
        Public Shared Function GetErrMsg(ByVal ErrNumber As Integer, ByVal ErrDescription As String, _
                                         ByVal Lang As String, ByVal ex As Exception) As String
            Dim StrErrText As String
            StrErrText = ErrDescription
            If (StrErrText Is Nothing OrElse StrErrText.Trim = "") AndAlso Not ex Is Nothing Then
                StrErrText = ex.Message
            End If
            Return "Error " & ErrNumber & ": " & StrErrText
        End Function
    End Class
End Namespace
