' Writes audit rows for actions that are performed or dismissed, and for item-level events not
' tied to any action. Every insert goes through the Service Policy and returns -1 when a failure
' is swallowed.
Imports RENVATEC.Utilities
Imports Microsoft.Practices.EnterpriseLibrary.ExceptionHandling
Imports Brinofen.BusinessObjects
Imports Brinofen.Data

Public Module ProjectionAuditService

    ''' <summary>
    ''' Each member's name, upper-cased, is stored as the event text, e.g. ResetLevels becomes
    ''' RESETLEVELS.
    ''' </summary>
    Public Enum ProjectionAuditEvents
        SetWaste = 0
        SetOnHand = 1
        InsertAction = 2
        ResetLevels = 3
        ResetLevelsOverriden = 4
    End Enum

    Public Function AuditAction(ByVal action As BusinessObjects.DmpcAction, ByVal eventString As String) As Integer

        Dim returnValue As Integer = -1

        Try

            ' Quantities are converted with CInt, which rounds to the nearest integer with halves
            ' going to the even number, so 2.5 is stored as 2.
            returnValue = ProjectionAuditData.qryRENVATECProjectionAudit_Insert(action.ActionID, action.ItemID, CInt(action.Quantity), CInt(action.ResolveQuantity), action.ActionTime, eventString, Nothing, 0, False)

        Catch ex As Exception

            If (ExceptionPolicy.HandleException(ex, "Service Policy")) Then
                Throw
            End If

        End Try

        Return returnValue

    End Function

    Public Function AuditActionPerformed(ByVal action As BusinessObjects.DmpcAction) As Integer


        ' The event text is the action type followed by PERFORMED, e.g. DROP PERFORMED.
        Return AuditAction(action, String.Format("{0} PERFORMED", action.Action))

    End Function

    Public Function AuditActionDismissed(ByVal action As BusinessObjects.DmpcAction) As Integer

        Return AuditAction(action, String.Format("{0} DISMISSED", action.Action))

    End Function


    Public Function AuditEvent(ByVal itemId As Integer, ByVal eventName As ProjectionAuditEvents, ByVal actualQuantity As Integer) As Integer

        Dim returnValue As Integer = -1

        Try

            ' MinValue IDs and planned quantity and DATETIME_NULL mark an event that is not tied
            ' to any action.
            returnValue = ProjectionAuditData.qryRENVATECProjectionAudit_Insert(Long.MinValue, itemId, Integer.MinValue, actualQuantity, MxConstants.DATETIME_NULL, eventName.ToString.ToUpper(), Nothing, 0, False)

        Catch ex As Exception

            If (ExceptionPolicy.HandleException(ex, "Service Policy")) Then
                Throw
            End If

        End Try

        Return returnValue
    End Function

End Module
