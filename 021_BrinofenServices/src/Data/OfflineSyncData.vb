Imports System.Data.SqlClient

Namespace Global.Brinofen.Data

''' <summary>
''' Back-office data access: each member runs the stored procedure it is named after (less
''' _Reader/_Scalar) with the call's arguments as parameters.
''' </summary>
Public Module OfflineSyncData

    Public Function qryRENVATECOfflineSync_Insert_Scalar(ByVal entityId As Object, ByVal syncType As Object, ByVal headerId As Object, Optional ByVal transaction As SqlTransaction = Nothing) As Object
        Return DataUtility.ExecuteScalar("qryRENVATECOfflineSync_Insert", transaction, DataUtility.Parameter("@EntityId", entityId), DataUtility.Parameter("@SyncType", syncType), DataUtility.Parameter("@HeaderId", headerId))
    End Function

End Module

End Namespace
