' Wraps the entity-user queries in shared functions that read entity-user links by entity or by
' user, update one link, add links for a string of entity IDs, and remove or grant temporary
' access. Every method makes one query call inside a Try block and passes any exception to the
' Enterprise Library "Service Policy". The exception is rethrown only when that policy says so.
' Otherwise the method returns its starting value: Nothing for lists, -1 for the integer results.
' The methods share no state and can be called in any order.
Imports System.Data
Imports Brinofen.BusinessObjects
Imports Brinofen.Data
Imports RENVATEC.Utilities

Public Class EntityUserService

#Region "Select"

    ''' <summary>
    ''' Builds an EntityUserList from the rows the query returns for the entity. The Using block
    ''' disposes the reader once the list constructor has consumed it. If the policy swallows a
    ''' failure, Nothing is returned.
    ''' </summary>
    Public Shared Function GetEntityUsers_ByEntityID(ByVal entityId As Int64) As EntityUserList

        Dim entityUsers As EntityUserList = Nothing
        Try

            Using dr As IDataReader = qryRENVATECEntityUsers_ListByEntityID_Reader(entityId, Nothing)
                entityUsers = New EntityUserList(dr)
            End Using

        Catch ex As Exception
            ' HandleException returns True when the policy wants the exception propagated. The
            ' bare Throw then rethrows it with its original stack trace. On False the exception is
            ' dropped.
            If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return entityuserS

    End Function

    ''' <summary>
    ''' Same pattern as GetEntityUsers_ByEntityID, keyed by user instead of entity.
    ''' </summary>
    Public Shared Function GetEntityUsers_ByUserID(ByVal userID As Int64) As EntityUserList

        Dim entityUsers As EntityUserList = Nothing
        Try

            Using dr As IDataReader = qryRENVATECEntityUsers_ListByUserID_Reader(userID, Nothing)
                entityUsers = New EntityUserList(dr)
            End Using

        Catch ex As Exception
            If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return entityUsers

    End Function

#End Region

#Region "Insert"

#End Region

#Region "Update"

    Public Shared Function UpdateEntityUser(ByVal entityUser As EntityUser) As Integer

        ' Stays -1 when the policy swallows a failure.
        Dim isUpdated As Integer = -1

        Try

            With entityUser
                ' The entity ID, user ID and default flag are read from the passed object. A
                ' Nothing argument fails here and goes through the same policy.
                isUpdated = qryRENVATECEntityUser_Update(.EntityID, .UserID, .IsDefault, Nothing, 0, False)
            End With

        Catch ex As Exception
            If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return isUpdated
    End Function

    ''' <summary>
    ''' entityIDs is one string passed to the query unchanged. This is the only method in the class
    ''' that lets the caller supply a transaction; it is forwarded as given.
    ''' </summary>
    Public Shared Function AddEntityUserList(ByVal entityIDs As String, ByVal userID As Int64, ByVal isDefault As Boolean, Optional ByVal transaction As SqlClient.SqlTransaction = Nothing) As Integer
        Dim isUpdated As Integer = -1

        Try
            isUpdated = qryRENVATECEntityUser_Add(entityIDs, userID, isDefault, transaction, 0, False)
        Catch ex As Exception
            If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return isUpdated
    End Function


#End Region


#Region "Delete"


    ''' <summary>
    ''' Removes the temporary access entries for the user through a single query, returning its
    ''' result or -1.
    ''' </summary>
    Public Shared Function DeleteTemporaryAccess(ByVal userID As Int64) As Integer

        Dim isUpdated As Integer = -1

        Try
            isUpdated = qryRENVATECEntityUser_DeleteTemporary(userID, Nothing, 0, False)
        Catch ex As Exception
            If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return isUpdated
    End Function

    ''' <summary>
    ''' entityIDs is forwarded as a single string along with the user ID. The exclusion rule is
    ''' applied by the query, not here.
    ''' </summary>
    Public Shared Function DeleteByUserIDExceptBaseEntity(ByVal entityIDs As String, ByVal userID As Int64) As Integer

        Dim isUpdated As Integer = -1

        Try
            isUpdated = qryRENVATECEntityUser_DeleteByUserIDExceptBaseEntity(entityIDs, userID, Nothing, 0, False)
        Catch ex As Exception
            If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return isUpdated
    End Function

    ''' <summary>
    ''' Returns the query result for granting the user temporary access to the entity, or -1 if the
    ''' policy swallows a failure.
    ''' </summary>
    Public Shared Function GrantTemporaryAccess(ByVal userID As Int64, ByVal entityID As Int64) As Integer

        Dim isUpdated As Integer = -1

        Try
            isUpdated = qryRENVATECEntityUser_GrantTemporary(userID, entityID, Nothing, 0, False)
        Catch ex As Exception
            If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return isUpdated
    End Function

#End Region

End Class
