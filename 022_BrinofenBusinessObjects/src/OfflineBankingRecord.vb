' Pairs one Banking header with a list of offline banking transaction records, and exposes both by
' name through the Items dictionary that the MxBusinessObject base overrides. Instances come from
' direct arguments, from the current row of a data reader, from a dictionary with the same keys,
' or from another record. Items is built lazily from the two fields, and each property setter
' clears it so the next read sees the new values. ToString reads through Items.
Imports RENVATEC.Utilities

<Serializable> _
Public Class OfflineBankingRecord
    Inherits MxBusinessObject

#Region " Class Member Declarations "
    Private _bankingHeader As Banking
    Private _bankingDetail As OfflineBankingTransactionRecordList
    Private Shared _empty As OfflineBankingRecord

#End Region

#Region " Business Properties and Methods "

    Public Property BankingHeader As Banking
        Get
            Return Me._bankingHeader
        End Get
        Set(value As Banking)
            Me._bankingHeader = value
            ' Dropping the cached dictionary makes the next Items read rebuild it from the fields,
            ' so Items never reports the old header.
            Me._items = Nothing
        End Set
    End Property

    Public Property BankingDetail As OfflineBankingTransactionRecordList
        Get
            Return Me._bankingDetail
        End Get
        Set(value As OfflineBankingTransactionRecordList)
            Me._bankingDetail = value
            Me._items = Nothing
        End Set
    End Property

#End Region

#Region " Class Factory "

#Region " Constructors "

    Public Sub New()

    End Sub

    Public Sub New(bankingHeader As Banking, bankingDetail As OfflineBankingTransactionRecordList)
        Me._bankingHeader = bankingHeader
        Me._bankingDetail = bankingDetail
    End Sub

    ''' <summary>
    ''' Reads the BankingHeader and BankingDetail columns of the row the reader already points at,
    ''' passing Nothing as the default. It never calls Read, so the caller must advance the reader
    ''' first. Pass False for closeAfterRead when more rows follow, as the list constructor does.
    ''' </summary>
    Public Sub New(reader As IDataReader, Optional closeAfterRead As Boolean = True)
        Me._bankingHeader = MxDataUtility.TryGetValueFromReader(Of Banking)(reader, "BankingHeader", Nothing)
        Me._bankingDetail = MxDataUtility.TryGetValueFromReader(Of OfflineBankingTransactionRecordList)(reader, "BankingDetail", Nothing)
        If closeAfterRead Then
            reader.Close()
        End If
    End Sub

    Public Sub New(dictionary As IDictionary)
        Me._bankingHeader = MxDataUtility.TryGetValueFromDictionary(Of Banking)(dictionary, "BankingHeader", Nothing)
        Me._bankingDetail = MxDataUtility.TryGetValueFromDictionary(Of OfflineBankingTransactionRecordList)(dictionary, "BankingDetail", Nothing)
    End Sub

    Public Sub New(source As OfflineBankingRecord)
        Me.BankingHeader = source.BankingHeader
        Me.BankingDetail = source.BankingDetail
    End Sub

#End Region

#Region " CopyFrom, Items, and Empty "

    Private _items As Dictionary(Of String, Object)

    <System.Xml.Serialization.XmlIgnore()> Public Overrides ReadOnly _
    Property Items() As Dictionary(Of String, Object)
        Get
            If Me._items Is Nothing Then
                Me._items = New Dictionary(Of String, Object)
                Me._items.Add("BankingHeader", Me._bankingHeader)
                Me._items.Add("BankingDetail", Me._bankingDetail)
            End If
            Return Me._items
        End Get
    End Property


    Public Shared ReadOnly Property Empty() As OfflineBankingRecord
        Get
            If _empty Is Nothing Then
                _empty = New OfflineBankingRecord()
                With _empty
                    .BankingHeader = Nothing
                    .BankingDetail = Nothing
                End With
            End If
            Return _empty
        End Get
    End Property

#End Region

#End Region

#Region " Overrides "

    Public Overrides Function ToString() As String
        Dim builder As New System.Text.StringBuilder("[OfflineBankingRecord:")
        ' A null value prints as null, so an empty record gives [OfflineBankingRecord:
        ' BankingHeader='null' BankingDetail='null'].
        builder.AppendFormat(" {0}='{1:}'", "BankingHeader", If(Me.Items("BankingHeader"), "null"))
        builder.AppendFormat(" {0}='{1:}'", "BankingDetail", If(Me.Items("BankingDetail"), "null"))
        builder.Append("]")
        Return builder.ToString()
    End Function

#End Region

End Class
