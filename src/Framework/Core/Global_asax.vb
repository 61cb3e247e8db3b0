Namespace WELNONO
    '----------------------------------------------------------------------------------------------------------------------
    'CLASS         : Global_asax
    'PURPOSE       : The application class of Global.asax: the date format of the screens, the start-up of the
    '                application and the one place that opens the database connection of the framework
    '----------------------------------------------------------------------------------------------------------------------
    Public Class Global_asax
        Inherits System.Web.HttpApplication

        'Date format of every screen date (evDateTime, audit date, TTDateWeb text)
        Public Shared DateFormat As String = "dd/MM/yyyy"

        '----------------------------------------------------------------------------------------------------------------------
        'PROCEDURE     : Application_Start
        'PURPOSE       : Publishes the date format and takes the connection string "WELNONO" of web.config
        '----------------------------------------------------------------------------------------------------------------------
        Public Sub Application_Start(ByVal sender As Object, ByVal e As EventArgs)
            Try
                Application("DateFormat") = DateFormat
                SysAdmin.clsGeneral.SQL_CONNECTION_STRING = FnGetConnString()
            Catch ex As Exception
                WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
                Throw
            End Try
        End Sub

        '----------------------------------------------------------------------------------------------------------------------
        'FUNCTION      : FnGetConnString
        'PURPOSE       : The connection string of the framework: the one set at start-up, else the environment's
        '                WELNONO_SQL (set by start.sh from settings.env), else web.config's "WELNONO"
        '----------------------------------------------------------------------------------------------------------------------
        Public Shared Function FnGetConnString() As String
            Dim cssWELNONO As System.Configuration.ConnectionStringSettings
            Try
                If SysAdmin.clsGeneral.SQL_CONNECTION_STRING = "" Then
                    SysAdmin.clsGeneral.SQL_CONNECTION_STRING = Environment.GetEnvironmentVariable("WELNONO_SQL") & ""
                End If
                If SysAdmin.clsGeneral.SQL_CONNECTION_STRING = "" Then
                    cssWELNONO = System.Configuration.ConfigurationManager.ConnectionStrings("WELNONO")
                    If cssWELNONO Is Nothing Then
                        Throw New System.Configuration.ConfigurationErrorsException("The connection string WELNONO is missing in web.config")
                    End If
                    SysAdmin.clsGeneral.SQL_CONNECTION_STRING = cssWELNONO.ConnectionString
                End If
                Return SysAdmin.clsGeneral.SQL_CONNECTION_STRING
            Catch
                Throw
            End Try
        End Function

        '----------------------------------------------------------------------------------------------------------------------
        'FUNCTION      : FnGetConnection
        'PURPOSE       : Opens a new connection to the WELNONO database; the caller closes it
        '----------------------------------------------------------------------------------------------------------------------
        Public Shared Function FnGetConnection() As System.Data.SqlClient.SqlConnection
            Dim cnnWELNONO As System.Data.SqlClient.SqlConnection
            Try
                cnnWELNONO = New System.Data.SqlClient.SqlConnection(FnGetConnString())
                cnnWELNONO.Open()
                Return cnnWELNONO
            Catch
                Throw
            End Try
        End Function
    End Class
End Namespace
