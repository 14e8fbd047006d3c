Imports System.Data.SqlClient

Namespace Global.Brinofen.Data

''' <summary>
''' Back-office data access: each member runs the stored procedure it is named after (less
''' _Reader/_Scalar) with the call's arguments as parameters.
''' </summary>
Public Module StoreData

    Public Function qryRENVATECSalesMain_CheckLastUnsynced_Scalar(Optional ByVal transaction As SqlTransaction = Nothing) As Object
        Return DataUtility.ExecuteScalar("qryRENVATECSalesMain_CheckLastUnsynced", transaction)
    End Function

    Public Function qryRENVATECStoreInfo_Select_Reader(Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECStoreInfo_Select", transaction)
    End Function

End Module

End Namespace
