Imports System.Data.SqlClient
Imports Brinofen.Data

''' <summary>
''' The denomination lines of a cash count.
''' </summary>
Public NotInheritable Class TransactionCashCountDetailService

    ''' <summary>
    ''' Private so that no instance can be made from outside the class; every member is shared.
    ''' </summary>
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Hands all five values to the data layer's insert and returns its integer result as is; the
    ''' total is taken from the caller, not worked out here from loose and rolls.
    ''' </summary>
    Public Shared Function Insert(ByVal transactionCashCountID As Long, ByVal denominationCode As String, ByVal loose As Integer, ByVal rolls As Integer, ByVal total As Double,
                                  Optional ByVal transaction As SqlTransaction = Nothing) As Integer
        Return TransactionCashCountData.qryRENVATECTransactionCashCountDetail_Insert(transactionCashCountID, denominationCode, loose, rolls, total, transaction)
    End Function

    ''' <summary>
    ''' Takes the same values as Insert and returns the update query's result unchanged; leaving out
    ''' the transaction passes Nothing on to the data layer.
    ''' </summary>
    Public Shared Function Update(ByVal transactionCashCountID As Long, ByVal denominationCode As String, ByVal loose As Integer, ByVal rolls As Integer, ByVal total As Double,
                                  Optional ByVal transaction As SqlTransaction = Nothing) As Integer
        Return TransactionCashCountData.qryRENVATECTransactionCashCountDetail_Update(transactionCashCountID, denominationCode, loose, rolls, total, transaction)
    End Function

End Class
