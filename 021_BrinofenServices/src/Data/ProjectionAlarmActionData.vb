Imports System.Data.SqlClient

Namespace Global.Brinofen.Data

''' <summary>
''' Back-office data access: each member runs the stored procedure it is named after (less
''' _Reader/_Scalar) with the call's arguments as parameters.
''' </summary>
Public Module ProjectionAlarmActionData

    Public Function qryRENVATECProjectionAlarmAction_InsertUpdate(ByVal action As Object, ByVal alarmsDelimited As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        Return DataUtility.ExecuteNonQuery("qryRENVATECProjectionAlarmAction_InsertUpdate", transaction, timeout, DataUtility.Parameter("@Action", action), DataUtility.Parameter("@AlarmsDelimited", alarmsDelimited))
    End Function

    Public Function qryRENVATECProjectionAlarmActions_List_Reader(Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECProjectionAlarmActions_List", transaction)
    End Function

End Module

End Namespace
