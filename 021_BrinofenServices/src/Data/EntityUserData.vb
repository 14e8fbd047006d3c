Imports System.Data.SqlClient

Namespace Global.Brinofen.Data

''' <summary>
''' Back-office data access: each member runs the stored procedure it is named after (less
''' _Reader/_Scalar) with the call's arguments as parameters.
''' </summary>
Public Module EntityUserData

    Public Function qryRENVATECEntityUser_Add(ByVal entityIDs As Object, ByVal userID As Object, ByVal isDefault As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        ' The transaction and timeout pass straight through to DataUtility.ExecuteNonQuery, and
        ' its Integer result is returned as is.
        Return DataUtility.ExecuteNonQuery("qryRENVATECEntityUser_Add", transaction, timeout, DataUtility.Parameter("@EntityIDs", entityIDs), DataUtility.Parameter("@UserID", userID), DataUtility.Parameter("@IsDefault", isDefault))
    End Function

    Public Function qryRENVATECEntityUser_AddIfNotExists(ByVal userID As Object, ByVal entityID As Object, ByVal isTemporary As Object, ByVal hasTemporaryAccess As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        Return DataUtility.ExecuteNonQuery("qryRENVATECEntityUser_AddIfNotExists", transaction, timeout, DataUtility.Parameter("@UserID", userID), DataUtility.Parameter("@EntityID", entityID), DataUtility.Parameter("@IsTemporary", isTemporary), DataUtility.Parameter("@HasTemporaryAccess", hasTemporaryAccess))
    End Function

    ''' <summary>
    ''' This runs its procedure with no parameters at all. Passing a transaction makes the call
    ''' commit or roll back together with the caller's other work on it.
    ''' </summary>
    Public Function qryRENVATECEntityUser_DeleteAll(Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        Return DataUtility.ExecuteNonQuery("qryRENVATECEntityUser_DeleteAll", transaction, timeout)
    End Function

    ''' <summary>
    ''' The entity list and the user are sent together. Which rows are kept is decided inside the
    ''' procedure, not by this code.
    ''' </summary>
    Public Function qryRENVATECEntityUser_DeleteByUserIDExceptBaseEntity(ByVal entityIDs As Object, ByVal userID As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        Return DataUtility.ExecuteNonQuery("qryRENVATECEntityUser_DeleteByUserIDExceptBaseEntity", transaction, timeout, DataUtility.Parameter("@EntityIDs", entityIDs), DataUtility.Parameter("@UserID", userID))
    End Function

    ''' <summary>
    ''' This needs only the user. It pairs with GrantTemporary, which takes both user and entity, so
    ''' a grant is scoped to one entity while this call is scoped to the user.
    ''' </summary>
    Public Function qryRENVATECEntityUser_DeleteTemporary(ByVal userID As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        Return DataUtility.ExecuteNonQuery("qryRENVATECEntityUser_DeleteTemporary", transaction, timeout, DataUtility.Parameter("@UserID", userID))
    End Function

    Public Function qryRENVATECEntityUser_GetByPosId_Reader(ByVal entityId As Object, ByVal posId As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        ' The reader is handed back open to the caller, who must read it and close it.
        Return DataUtility.ExecuteReader("qryRENVATECEntityUser_GetByPosId", transaction, DataUtility.Parameter("@EntityId", entityId), DataUtility.Parameter("@PosId", posId))
    End Function

    Public Function qryRENVATECEntityUser_GrantTemporary(ByVal userID As Object, ByVal entityID As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        Return DataUtility.ExecuteNonQuery("qryRENVATECEntityUser_GrantTemporary", transaction, timeout, DataUtility.Parameter("@UserID", userID), DataUtility.Parameter("@EntityID", entityID))
    End Function

    Public Function qryRENVATECEntityUser_Insert(ByVal entityID As Object, ByVal userID As Object, ByVal isDefault As Object, ByVal value4 As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        Return DataUtility.ExecuteNonQuery("qryRENVATECEntityUser_Insert", transaction, timeout, DataUtility.Parameter("@EntityID", entityID), DataUtility.Parameter("@UserID", userID), DataUtility.Parameter("@IsDefault", isDefault), DataUtility.Parameter("@Value4", value4))
    End Function

    Public Function qryRENVATECEntityUser_Update(ByVal entityID As Object, ByVal userID As Object, ByVal isDefault As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        Return DataUtility.ExecuteNonQuery("qryRENVATECEntityUser_Update", transaction, timeout, DataUtility.Parameter("@EntityID", entityID), DataUtility.Parameter("@UserID", userID), DataUtility.Parameter("@IsDefault", isDefault))
    End Function

    ''' <summary>
    ''' It lists by entity and returns an open reader for the caller to iterate and close. It has no
    ''' timeout, like the other readers.
    ''' </summary>
    Public Function qryRENVATECEntityUsers_ListByEntityID_Reader(ByVal entityId As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECEntityUsers_ListByEntityID", transaction, DataUtility.Parameter("@EntityId", entityId))
    End Function

    ''' <summary>
    ''' It lists by user, the counterpart of ListByEntityID, with the same reader ownership.
    ''' </summary>
    Public Function qryRENVATECEntityUsers_ListByUserID_Reader(ByVal userID As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECEntityUsers_ListByUserID", transaction, DataUtility.Parameter("@UserID", userID))
    End Function

End Module

End Namespace
