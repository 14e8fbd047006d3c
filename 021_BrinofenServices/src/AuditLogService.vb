Imports Brinofen.Data

''' <summary>
''' Writes entries to the audit log, in the order of AuditLogItem's fields.
''' </summary>
Public NotInheritable Class AuditLogService

    Private Sub New()
    End Sub

    Public Shared Function Insert(ByVal auditDateTime As DateTime, ByVal auditType As String, ByVal title As String, ByVal auditNote As String,
                                  ByVal auditQuantity As Double, ByVal auditValue As Double, ByVal userName As String, ByVal fullName As String, ByVal entity As String) As Integer
        Return AuditData.qryRENVATECAuditLog_Insert(auditDateTime, auditType, title, auditNote, auditQuantity, auditValue, userName, fullName, entity)
    End Function

End Class
