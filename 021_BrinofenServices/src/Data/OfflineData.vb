Imports System.Data.SqlClient
Imports Brinofen.Common.Domain

Namespace Global.Brinofen.Data

''' <summary>
''' The offline cash-up reads and writes that OfflineServiceShared needs. A record written from a
''' business object goes with one parameter per simple value of its Items.
''' </summary>
Partial Public Module OfflineDataClient

    ''' <summary>
    ''' Partial merges these members into the same OfflineDataClient module as the Clear and
    ''' control-info methods declared elsewhere in this namespace, so member names must stay unique
    ''' across both declarations. Like the other readers, it takes no timeout.
    ''' </summary>
    Public Function qryRENVATECOffline_GetOfflineValues_Reader(ByVal entityID As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECOffline_GetOfflineValues", transaction, DataUtility.Parameter("@EntityID", entityID))
    End Function

    Public Function qryRENVATECOffline_UpdateOfflineValues(ByVal entityID As Object, ByVal floatNumber As Object, ByVal floatValue As Object, ByVal floatType As Object, ByVal timeStamp As Object, Optional ByVal transaction As SqlTransaction = Nothing) As Integer
        Return DataUtility.ExecuteNonQuery("qryRENVATECOffline_UpdateOfflineValues", transaction, 0, DataUtility.Parameter("@EntityID", entityID), DataUtility.Parameter("@FloatNumber", floatNumber), DataUtility.Parameter("@FloatValue", floatValue), DataUtility.Parameter("@Type", floatType), DataUtility.Parameter("@TimeStamp", timeStamp))
    End Function

    Public Function qryRENVATECOffline_GetBanking_Reader(ByVal bankingID As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECOffline_GetBanking", transaction, DataUtility.Parameter("@BankingID", bankingID))
    End Function

    ''' <summary>
    ''' Finds banking by a float count id instead of a banking id.
    ''' </summary>
    Public Function qryRENVATECOffline_GetBankingByFloatCount_Reader(ByVal bankingFloatCountID As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECOffline_GetBankingByFloatCount", transaction, DataUtility.Parameter("@BankingFloatCountID", bankingFloatCountID))
    End Function

    Public Function qryRENVATECOffline_GetBankingTransactions_Reader(ByVal bankingID As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECOffline_GetBankingTransactions", transaction, DataUtility.Parameter("@BankingID", bankingID))
    End Function

    Public Function qryRENVATECOffline_GetBankingDeposit_Reader(ByVal bankingID As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECOffline_GetBankingDeposit", transaction, DataUtility.Parameter("@BankingID", bankingID))
    End Function

    Public Function qryRENVATECOffline_GetFloatCount_Reader(ByVal id As Object, ByVal byCashCount As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECOffline_GetFloatCount", transaction, DataUtility.Parameter("@ID", id), DataUtility.Parameter("@ByCashCount", byCashCount))
    End Function

    Public Function qryRENVATECOffline_GetRegisterConfirmations_Reader(ByVal bankingFloatCountID As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECOffline_GetRegisterConfirmations", transaction, DataUtility.Parameter("@BankingFloatCountID", bankingFloatCountID))
    End Function

    Public Function qryRENVATECOffline_GetFloatMovements_Reader(ByVal referenceID As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECOffline_GetFloatMovements", transaction, DataUtility.Parameter("@ReferenceID", referenceID))
    End Function

    Public Function qryRENVATECOffline_GetFloatMovementSummary_Reader(ByVal referenceID As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECOffline_GetFloatMovementSummary", transaction, DataUtility.Parameter("@ReferenceID", referenceID))
    End Function

    ''' <summary>
    ''' Filters register movements on entity, movement type and reference. The summaries reader
    ''' below drops the type and keeps entity and reference.
    ''' </summary>
    Public Function qryRENVATECOffline_GetRegisterFloatMovements_Reader(ByVal entityID As Object, ByVal registerFloatMovementTypeID As Object, ByVal referenceID As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECOffline_GetRegisterFloatMovements", transaction, DataUtility.Parameter("@EntityID", entityID), DataUtility.Parameter("@RegisterFloatMovementTypeID", registerFloatMovementTypeID), DataUtility.Parameter("@ReferenceID", referenceID))
    End Function

    Public Function qryRENVATECOffline_GetRegisterFloatMovementSummaries_Reader(ByVal entityID As Object, ByVal referenceID As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECOffline_GetRegisterFloatMovementSummaries", transaction, DataUtility.Parameter("@EntityID", entityID), DataUtility.Parameter("@ReferenceID", referenceID))
    End Function

    Public Function qryRENVATECOffline_GetAuditItem_Reader(ByVal auditID As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECOffline_GetAuditItem", transaction, DataUtility.Parameter("@AuditID", auditID))
    End Function

    ''' <summary>
    ''' Writes one record (Banking, BankingTransaction, FloatCount, RegisterConfirmation,
    ''' FloatMovement, RegisterFloatMovement and their summaries) under its own id, replacing any
    ''' stored row with that id: procedure qryRENVATECOffline_Replace + the record's type name.
    ''' </summary>
    Public Function qryRENVATECOffline_Replace(ByVal record As EntityBase, Optional ByVal transaction As SqlTransaction = Nothing) As Integer
        ' A record whose runtime type is FloatCount runs qryRENVATECOffline_ReplaceFloatCount.
        ' Because the name comes from GetType, a subclass uses its own name. A Nothing record
        ' throws NullReferenceException before any database call. The only parameters are those
        ' DataUtility.ItemParameters builds from Items.
        Return DataUtility.ExecuteNonQuery("qryRENVATECOffline_Replace" & record.GetType().Name, transaction, 0, DataUtility.ItemParameters(record.Items))
    End Function

    ''' <summary>
    ''' Sends the movement's item parameters plus the current entity id, which is passed separately
    ''' from the movement record.
    ''' </summary>
    Public Function qryRENVATECOffline_ReplaceLatestRegisterFloatMovement(ByVal entityID As Object, ByVal movement As EntityBase, Optional ByVal transaction As SqlTransaction = Nothing) As Integer
        ' Copied into a List because one more parameter has to be appended, then turned back into
        ' an array for ExecuteNonQuery.
        Dim parameters As New List(Of SqlParameter)(DataUtility.ItemParameters(movement.Items))
        ' Added last under the name @CurrentEntityID. An item parameter with that same name would
        ' put two parameters of one name on the command.
        parameters.Add(DataUtility.Parameter("@CurrentEntityID", entityID))
        Return DataUtility.ExecuteNonQuery("qryRENVATECOffline_ReplaceLatestRegisterFloatMovement", transaction, 0, parameters.ToArray())
    End Function

End Module

Partial Public Module OfflineSyncData

    ''' <summary>
    ''' The count comes back untyped as Object; callers convert it and handle Nothing or DBNull
    ''' themselves.
    ''' </summary>
    Public Function qryRENVATECOfflineSync_CountReady_Scalar(ByVal entityID As Object, Optional ByVal transaction As SqlTransaction = Nothing) As Object
        Return DataUtility.ExecuteScalar("qryRENVATECOfflineSync_CountReady", transaction, DataUtility.Parameter("@EntityID", entityID))
    End Function

    Public Function qryRENVATECOfflineSync_GetNext_Reader(ByVal entityID As Object, ByVal searchFromSyncID As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECOfflineSync_GetNext", transaction, DataUtility.Parameter("@EntityID", entityID), DataUtility.Parameter("@SearchFromSyncID", searchFromSyncID))
    End Function

    ''' <summary>
    ''' Marks completion by the token alone, without an entity id.
    ''' </summary>
    Public Function qryRENVATECOfflineSync_SetComplete(ByVal syncToken As Object, Optional ByVal transaction As SqlTransaction = Nothing) As Integer
        Return DataUtility.ExecuteNonQuery("qryRENVATECOfflineSync_SetComplete", transaction, 0, DataUtility.Parameter("@SyncToken", syncToken))
    End Function

    ''' <summary>
    ''' This check and the Insert below are separate round trips. Only passing one SqlTransaction to
    ''' both puts them in the same transaction.
    ''' </summary>
    Public Function qryRENVATECOfflineSyncToken_Exists_Scalar(ByVal syncToken As Object, Optional ByVal transaction As SqlTransaction = Nothing) As Object
        Return DataUtility.ExecuteScalar("qryRENVATECOfflineSyncToken_Exists", transaction, DataUtility.Parameter("@SyncToken", syncToken))
    End Function

    Public Function qryRENVATECOfflineSyncToken_Insert(ByVal syncToken As Object, ByVal status As Object, Optional ByVal transaction As SqlTransaction = Nothing) As Integer
        Return DataUtility.ExecuteNonQuery("qryRENVATECOfflineSyncToken_Insert", transaction, 0, DataUtility.Parameter("@SyncToken", syncToken), DataUtility.Parameter("@Status", status))
    End Function

End Module

End Namespace
