Namespace WELNONOFRW.FRW.TTAuditTrail
    '----------------------------------------------------------------------------------------------------------------------
    'CLASS         : DAL_AuditTrial
    'PURPOSE       : Writes the audit trail of the screens into the Log table
    '----------------------------------------------------------------------------------------------------------------------
    Public Class DAL_AuditTrial
        Public Sub New()
        End Sub

        '----------------------------------------------------------------------------------------------------------------------
        'PROCEDURE     : FnCallFrmUIInsertAudit
        'PURPOSE       : One Log row: Project WELNONO, the user, Form = the menu id, Method = the action,
        '                Content = AuditType|AuditDate|UniqueId (the server clock stamps the row)
        '----------------------------------------------------------------------------------------------------------------------
        Public Sub FnCallFrmUIInsertAudit(ByVal UniqueId As String, ByVal AuditType As String, ByVal UserId As String, _
                                          ByVal MenuId As String, ByVal AuditDate As String, ByVal Action As String)
            Try
                SysAdmin.clsLog.WriteLog(WELNONO.Global_asax.FnGetConnString(), UserId, "WELNONO", MenuId, Action, _
                                         AuditType & "|" & AuditDate & "|" & UniqueId)
            Catch
                Throw
            End Try
        End Sub
    End Class
End Namespace
