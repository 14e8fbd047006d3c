Namespace Base

    ''' <summary>
    ''' The polling settings of one POS import (PosCommonBase subclass), filled from its own keys.
    ''' DoNotProcessBefore is a date text; a text that does not parse leaves no lower bound.
    ''' </summary>
    Public Class CommonConfig
        Public Property GatewayEnabled As Boolean
        Public Property PollInterval As Integer
        Public Property DaysToRecover As Integer
        Public Property DaysToRecoverOnStartup As Integer
        Public Property DoNotProcessBefore As String
    End Class

    ''' <summary>
    ''' Reads stored tbSalesMain transactions and writes new ones.
    ''' </summary>
    Public Interface ISalesMainRepository
        Function LoadTransaction(ByVal record As BusinessObjects.SalesItemRecord) As BusinessObjects.ISalesTransaction
        Function PersistTransaction(ByVal salesTransaction As BusinessObjects.ISalesTransaction) As Boolean
    End Interface

End Namespace
