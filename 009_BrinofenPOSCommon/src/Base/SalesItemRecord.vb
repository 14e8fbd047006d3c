
Namespace Base.BusinessObjects

    ''' <summary>
    ''' One tbSalesMain row as a POS import builds it. A column left Nothing is left out of the
    ''' insert so that the table's default applies. TransactionVerion is the TransactionVersion
    ''' column; LastUpdateTime is the POS's own change time of the sale and is not stored.
    ''' </summary>
    Public Class SalesItemRecord
        Public Property RecordType As Global.Brinofen.BusinessObjects.LiveLink.SalesRecordType
        Public Property RecordSubType As String
        Public Property TransactionId As Long?
        Public Property POSTransactionId As Long?
        Public Property EntityId As Integer?
        Public Property RegisterId As Integer?
        Public Property PollDate As String
        Public Property BusinessDay As String
        Public Property PollCount As Decimal?
        Public Property PollAmount As Decimal?
        Public Property ClerkId As Integer?
        Public Property ClerkName As String
        Public Property CustomerId As String
        Public Property Synced As Integer?
        Public Property PLUCodeID As Long?
        Public Property PLUCode As String
        Public Property SequenceNo As Integer?
        Public Property Flag As Integer?
        Public Property ApplyTax As Integer?
        Public Property ItemTax As Decimal?
        Public Property ItemDiscount As Decimal?
        Public Property PriceLevel As String
        Public Property SubTypeDescription As String
        Public Property TransactionVerion As Integer?
        Public Property ParentId As Integer?
        Public Property MicrosId As Integer?
        Public Property LastUpdateTime As DateTime

        Public Sub New()
        End Sub

        ''' <summary>
        ''' A copy of every value of the given record.
        ''' </summary>
        Public Sub New(ByVal record As SalesItemRecord)
            Me.New()
            For Each field As Reflection.FieldInfo In GetType(SalesItemRecord).GetFields(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
                field.SetValue(Me, field.GetValue(record))
            Next
        End Sub
    End Class

    ''' <summary>
    ''' Reads the records of a POS for the days from startDate.
    ''' </summary>
    Public Interface IPosDataSource
        Function GetTransactions(ByVal startDate As DateTime, ByVal entityId As Integer) As IEnumerable(Of SalesItemRecord)
    End Interface

    ''' <summary>
    ''' The records of one sale, written to tbSalesMain together.
    ''' </summary>
    Public Interface ISalesTransaction
        ReadOnly Property Records As IEnumerable(Of SalesItemRecord)
        Function IsValid() As Boolean
        Function HasRecords() As Boolean
        Sub SetTransactionVersion(ByVal transactionVersion As Integer)
    End Interface

    Public Class SalesTransaction
        Implements ISalesTransaction

        Private ReadOnly _records As List(Of SalesItemRecord)

        Public Sub New(ByVal records As IEnumerable(Of SalesItemRecord))
            _records = New List(Of SalesItemRecord)(records)
        End Sub

        Public ReadOnly Property Records As IEnumerable(Of SalesItemRecord) Implements ISalesTransaction.Records
            Get
                Return _records
            End Get
        End Property

        ''' <summary>
        ''' A sale is written only when it has records.
        ''' </summary>
        Public Function IsValid() As Boolean Implements ISalesTransaction.IsValid
            Return HasRecords()
        End Function

        Public Function HasRecords() As Boolean Implements ISalesTransaction.HasRecords
            Return _records.Count > 0
        End Function

        Public Sub SetTransactionVersion(ByVal transactionVersion As Integer) Implements ISalesTransaction.SetTransactionVersion
            For Each record As SalesItemRecord In _records
                record.TransactionVerion = transactionVersion
            Next
        End Sub

        ''' <summary>
        ''' The highest TransactionVersion of the records; 0 when there are none or none is set.
        ''' </summary>
        Public Function GetVersionNumber() As Integer
            Dim version As Integer = 0
            For Each record As SalesItemRecord In _records
                If record.TransactionVerion.GetValueOrDefault() > version Then version = record.TransactionVerion.Value
            Next
            Return version
        End Function
    End Class

End Namespace
