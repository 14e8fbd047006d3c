Imports System.Data.SqlClient

Namespace Global.Brinofen.Data

''' <summary>
''' Back-office data access: each member runs the stored procedure it is named after (less
''' _Reader/_Scalar) with the call's arguments as parameters.
''' </summary>
Public Module OfflineCashUpData

    ''' <summary>
    ''' Sends no parameters at all. The method returns only ExecuteNonQuery's Integer, so any rows
    ''' the procedure selects never reach the caller through it.
    ''' </summary>
    Public Function mxOfflineCashUp_Cashiers(Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        Return DataUtility.ExecuteNonQuery("mxOfflineCashUp_Cashiers", transaction, timeout)
    End Function

    Public Function mxOfflineCashUp_CashiersWithoutCashierOpen(Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        Return DataUtility.ExecuteNonQuery("mxOfflineCashUp_CashiersWithoutCashierOpen", transaction, timeout)
    End Function

    ''' <summary>
    ''' Parameterless reader form; the caller closes the returned IDataReader.
    ''' </summary>
    Public Function mxOfflineCashUp_GetClerks_Reader(Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("mxOfflineCashUp_GetClerks", transaction)
    End Function

    Public Function mxOfflineCashUp_StartOfDay(ByRef startofday As Object, ByVal businessday As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        Dim startofdayParameter As SqlParameter = DataUtility.OutputParameter("@Startofday", startofday)
        Dim executed As Integer = DataUtility.ExecuteNonQuery("mxOfflineCashUp_StartOfDay", transaction, timeout, startofdayParameter, DataUtility.Parameter("@Businessday", businessday))
        DataUtility.ReadOutput(startofdayParameter, startofday)
        Return executed
    End Function

End Module

End Namespace
