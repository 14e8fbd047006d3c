' Pairs one banking transaction with its cash deposit as an MxBusinessObject, and exposes both
' values through a lazily built Items dictionary. It is built from arguments, from the current row
' of a data reader, or from a dictionary keyed Transaction and CashDeposit. Setters clear the
' cached dictionary, so the next Items read and ToString reflect the change.
Imports RENVATEC.Utilities

<Serializable> _
Public Class OfflineBankingTransactionRecord
    Inherits MxBusinessObject

#Region " Class Member Declarations "
    Private _transaction As BankingTransaction
    Private _cashDeposit As TransactionCashDeposit

    Private Shared _empty As OfflineBankingTransactionRecord
#End Region

#Region " Business Properties and Methods "

    Public Property Transaction As BankingTransaction
        Get
            Return Me._transaction
        End Get
        Set(value As BankingTransaction)
            Me._transaction = value
            Me._items = Nothing
        End Set
    End Property

    Public Property CashDeposit As TransactionCashDeposit
        Get
            Return Me._cashDeposit
        End Get
        Set(value As TransactionCashDeposit)
            Me._cashDeposit = value
            Me._items = Nothing
        End Set
    End Property

#End Region

#Region " Class Factory "

#Region " Constructors "
    Public Sub New()

    End Sub

    Public Sub New(transaction As BankingTransaction, cashDeposit As TransactionCashDeposit)
        Me._transaction = transaction
        Me._cashDeposit = cashDeposit
    End Sub


    ''' <summary>
    ''' Reads the Transaction and CashDeposit columns of the row the caller has already moved to. If
    ''' closeAfterRead is left True, the reader is closed afterwards, which would end a multi-row
    ''' loop.
    ''' </summary>
    Public Sub New(reader As IDataReader, Optional closeAfterRead As Boolean = True)
        Me._transaction = MxDataUtility.TryGetValueFromReader(Of BankingTransaction)(reader, "Transaction", Nothing)
        Me._cashDeposit = MxDataUtility.TryGetValueFromReader(Of TransactionCashDeposit)(reader, "CashDeposit", Nothing)
        If closeAfterRead Then
            reader.Close()
        End If
    End Sub

    Public Sub New(dictionary As IDictionary)
        Me._transaction = MxDataUtility.TryGetValueFromDictionary(Of BankingTransaction)(dictionary, "Transaction", Nothing)
        Me._cashDeposit = MxDataUtility.TryGetValueFromDictionary(Of TransactionCashDeposit)(dictionary, "CashDeposit", Nothing)
    End Sub

#End Region

#Region " CopyFrom, Items, and Empty "

    Private _items As Dictionary(Of String, Object)

    <System.Xml.Serialization.XmlIgnore()> Public Overrides ReadOnly _
    Property Items() As Dictionary(Of String, Object)
        Get
            ' Built only on the first read after construction or after a setter call; until then
            ' the same dictionary object is returned.
            If Me._items Is Nothing Then
                Me._items = New Dictionary(Of String, Object)
                Me._items.Add("Transaction", Me._transaction)
                Me._items.Add("CashDeposit", Me._cashDeposit)

            End If
            Return Me._items
        End Get
    End Property


    Public Shared ReadOnly Property Empty() As OfflineBankingTransactionRecord
        Get
            ' Created on first use and shared afterwards. The fields already start empty, so the
            ' assignments of Nothing only clear its Items cache.
            If _empty Is Nothing Then
                _empty = New OfflineBankingTransactionRecord()
                With _empty
                    .Transaction = Nothing
                    .CashDeposit = Nothing
                End With
            End If
            Return _empty
        End Get
    End Property

#End Region

#End Region

#Region " Overrides "

    Public Overrides Function ToString() As String
        Dim builder As New System.Text.StringBuilder("(OfflineBankingTransactionRecord)")
        For Each i As KeyValuePair(Of String, Object) In Me.Items
            ' Each entry adds a ' - [key]=[value]' segment, with null printed for missing values,
            ' e.g. ' - [CashDeposit]=[null]'.
            builder.AppendFormat(" - [{0}]=[{1}]", i.Key, If(i.Value Is Nothing, "null", i.Value.ToString))
        Next
        Return builder.ToString
    End Function

#End Region

End Class
