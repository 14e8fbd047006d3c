Imports System.Data.SqlClient

Namespace Global.Brinofen.Data

''' <summary>
''' Back-office data access: each member runs the stored procedure it is named after (less
''' _Reader/_Scalar) with the call's arguments as parameters.
''' </summary>
Public Module ProjectionAuditData

    Public Function qryRENVATECProjectionAudit_Insert(ByVal actionID As Object, ByVal itemID As Object, ByVal quantity As Object, ByVal resolveQuantity As Object, ByVal actionTime As Object, ByVal eventString As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        Return DataUtility.ExecuteNonQuery("qryRENVATECProjectionAudit_Insert", transaction, timeout, DataUtility.Parameter("@ActionID", actionID), DataUtility.Parameter("@ItemID", itemID), DataUtility.Parameter("@Quantity", quantity), DataUtility.Parameter("@ResolveQuantity", resolveQuantity), DataUtility.Parameter("@ActionTime", actionTime), DataUtility.Parameter("@EventString", eventString))
    End Function

End Module

End Namespace
