' Holds one offline cash-up as three parts: a cash deposit detail, a counted cash amount and a
' starting float count. A record can be built empty, from those parts, from the current row of a
' data reader, from a dictionary, or by copying another record. Items exposes the three parts
' under the same keys the reader and dictionary constructors read, as a cached dictionary that
' each setter discards. The list class turns every reader row into a record and then closes the
' reader.
Imports System.Collections.Generic
Imports System.Data
Imports RENVATEC.Utilities

<Serializable()> _
Public Class OfflineCashupRecord
    Inherits MxBusinessObject


    Private _cashUpDetail As TransactionCashDeposit

    Public Property CashUpDetail() As TransactionCashDeposit
        Get
            Return _cashUpDetail
        End Get
        Set(ByVal value As TransactionCashDeposit)
            _cashUpDetail = value
            ' Dropping the cached dictionary makes Items rebuild it with the new value on its next
            ' read; the other two setters do the same.
            _items = Nothing
        End Set
    End Property



    Private _cashCount As CashCount

    Public Property CashCount() As CashCount
        Get
            Return _cashCount
        End Get
        Set(ByVal value As CashCount)
            _cashCount = value
            _items = Nothing
        End Set
    End Property


    Private _startingFloatCount As CashCount

    Public Property StartingFloatCount() As CashCount
        Get
            Return _startingFloatCount
        End Get
        Set(ByVal value As CashCount)
            _startingFloatCount = value
            _items = Nothing
        End Set
    End Property

    Public Sub New()
    End Sub
    Public Sub New(ByVal cashUpDetail As TransactionCashDeposit, ByVal cashCount As CashCount, ByVal startingFloatCount As CashCount)
        _cashUpDetail = cashUpDetail
        _cashCount = cashCount
        _startingFloatCount = startingFloatCount
    End Sub

    ''' <summary>
    ''' Passing False for closeAfterRead leaves the reader open, which the list constructor needs so
    ''' it can move on to later rows.
    ''' </summary>
    Public Sub New(ByVal reader As IDataReader, Optional ByVal closeAfterRead As Boolean = True)
        _cashUpDetail = TryGetValueFromReader(Of TransactionCashDeposit)(reader, "CashUpDetail", Nothing)
        _cashCount = TryGetValueFromReader(Of CashCount)(reader, "CashCount", Nothing)
        _startingFloatCount = TryGetValueFromReader(Of CashCount)(reader, "StartingFloatCount", Nothing)
        If closeAfterRead Then
            reader.Close()
        End If
    End Sub

    Public Sub New(ByVal dictionary As IDictionary)
        _cashUpDetail = TryGetValueFromDictionary(Of TransactionCashDeposit)(dictionary, "CashUpDetail", Nothing)
        _cashCount = TryGetValueFromDictionary(Of CashCount)(dictionary, "CashCount", Nothing)
        _startingFloatCount = TryGetValueFromDictionary(Of CashCount)(dictionary, "StartingFloatCount", Nothing)
    End Sub

    Public Sub New(ByVal source As OfflineCashupRecord)
        ' Assigning through the properties rather than the fields also clears any cached Items.
        CashUpDetail = source.CashUpDetail
        CashCount = source.CashCount
        StartingFloatCount = source.StartingFloatCount
    End Sub

    Private _items As Dictionary(Of String, Object)
    <Xml.Serialization.XmlIgnore()>
    Public Overrides ReadOnly Property Items() As Dictionary(Of String, Object)
        Get
            ' The dictionary is built on first read and reused until a setter resets it.
            If _items Is Nothing Then
                _items = New Dictionary(Of String, Object)
                _items.Add("CashUpDetail", _cashUpDetail)
                _items.Add("CashCount", _cashCount)
                _items.Add("StartingFloatCount", _startingFloatCount)
            End If
            Return _items
        End Get
    End Property


    Private Shared _empty As OfflineCashupRecord
    Public Shared ReadOnly Property Empty() As OfflineCashupRecord
        Get
            ' One instance is created on first access and shared by every caller, so a change made
            ' through its setters is seen by all of them.
            If _empty Is Nothing Then
                _empty = New OfflineCashupRecord
                With _empty
                    .CashUpDetail = Nothing
                    .CashCount = Nothing
                    .StartingFloatCount = Nothing
                End With
            End If
            Return _empty
        End Get
    End Property

End Class

<Serializable()> _
Public Class OfflineCashupRecordList
    Inherits List(Of OfflineCashupRecord)

    Public Sub New()
    End Sub

    Public Sub New(ByVal reader As IDataReader)

        ' Each record is told not to close the reader, and it is closed once after the last row.
        Do While reader.Read()
            Me.Add(New OfflineCashupRecord(reader, False))
        Loop

        If (Not reader.IsClosed) Then
            reader.Close()
        End If
    End Sub

    Public Function ToBusinessObjectList() As List(Of MxBusinessObject)
        ' Copies into a new list typed as the base class, so the list's later changes are not
        ' reflected.
        Return New List(Of MxBusinessObject)(Me.ToArray())
    End Function

End Class
