Imports System.Data.SqlClient
Imports Brinofen.BusinessObjects
Imports Brinofen.Data

''' <summary>
''' Writes audit items to the audit trail.
''' </summary>
Public Module AuditService

    ''' <summary>
    ''' An audit item stamped now for the event, the entity it happened at (Integer.MinValue for
    ''' none) and, when given, the user who did it.
    ''' </summary>
    Public Function GetStandardAuditItem(ByVal category As AuditItem.AuditCategory, ByVal auditEvent As AuditItem.AuditEvent, ByVal title As String, ByVal details As String,
                                         Optional ByVal eventEntityID As Integer = Integer.MinValue, Optional ByVal user As BusinessUser = Nothing) As AuditItem
        Dim item As New AuditItem()
        item.AuditDateTime = DateTime.Now
        item.AuditCategoryID = category
        item.AuditEventID = auditEvent
        item.AuditTitle = title
        item.AuditDetails = details
        item.EventEntityID = eventEntityID
        item.EventEntityLocalDateTime = RENVATEC.Utilities.MxConstants.DATETIME_NULL
        If user IsNot Nothing Then
            item.UserName = user.UserName
            item.FullName = user.FirstandLastName
            item.UserEntityID = CInt(user.EntityID)
        End If
        Return item
    End Function

    Public Sub Audit(ByVal item As AuditableItem, Optional ByVal hasChildren As Boolean = False, Optional ByVal transaction As SqlTransaction = Nothing)
        AuditData.qryRENVATECAudit_Insert(item.Item, hasChildren, transaction)
    End Sub

End Module

''' <summary>
''' An audit item on its way to the trail, with what started the audited action.
''' </summary>
Public Class AuditableItem

    Public Sub New(ByVal item As AuditItem, Optional ByVal originator As AuditActionOriginator = Nothing)
        Me.Item = item
        Me.Originator = originator
    End Sub

    Public ReadOnly Property Item As AuditItem
    Public ReadOnly Property Originator As AuditActionOriginator

End Class

''' <summary>
''' What started an audited action; Nothing where the service itself acts.
''' </summary>
Public Class AuditActionOriginator
End Class
