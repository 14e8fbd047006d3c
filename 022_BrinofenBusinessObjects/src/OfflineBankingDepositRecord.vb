' Wraps a single BankingDeposit as a business object, plus a list type that builds one record per
' row of a data reader. A record can be created empty, from a BankingDeposit, from a reader row or
' a dictionary entry keyed BankingDepositDetail, or by copying another record. Its state is
' exposed through a lazily built Items dictionary that the property setter invalidates.
Imports System.Collections.Generic
Imports System.Runtime.Serialization.Formatters.Binary
Imports RENVATEC.Utilities
Imports System.Xml.Serialization
Imports Brinofen.Common.Data
Imports System.Data

<Serializable()>
Public Class OfflineBankingDepositRecord
    Inherits MxBusinessObject

#Region " Class Member Declarations "
    Private _bankingDepositDetail As BankingDeposit
#End Region

#Region " Constructors "
    ''' <summary>
    ''' Construct an empty OfflineBankingDepositRecord object.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Construct a OfflineBankingDepositRecord.
    ''' </summary>
    ''' <param name="bankingDepositDetail"></param>
    Public Sub New(bankingDepositDetail As BankingDeposit)
        _bankingDepositDetail = bankingDepositDetail
    End Sub

    ''' <summary>
    ''' Construct an OfflineBankingDepositRecord object from a data reader.
    ''' </summary>
    ''' <param name="reader"></param>
    ''' <remarks></remarks>
    Public Sub New(reader As IDataReader, Optional closeAfterRead As Boolean = True)
        ' Reads the row the reader is currently on. The list constructor passes False so the
        ' reader stays open for its next Read.
        _bankingDepositDetail = MxDataUtility.TryGetValueFromReader(Of BankingDeposit)(reader, "BankingDepositDetail", Nothing)

        If closeAfterRead Then
            reader.Close()
        End If
    End Sub

    ''' <summary>
    ''' Construct an OfflineBankingDepositRecord object from a dictionary object.
    ''' </summary>
    ''' <param name="dictionary"></param>
    ''' <remarks></remarks>
    Public Sub New(dictionary As IDictionary)
        _bankingDepositDetail = MxDataUtility.TryGetValueFromDictionary(Of BankingDeposit)(dictionary, "BankingDepositDetail", Nothing)
    End Sub

    ''' <summary>
    ''' Copy Constructor.
    ''' </summary>
    ''' <param name="source"></param>
    Public Sub New(source As OfflineBankingDepositRecord)
        ' Assigns through the setter rather than the field. A Nothing source throws
        ' NullReferenceException when its property is read.
        BankingDepositDetail = source.BankingDepositDetail
    End Sub

#End Region


#Region " Properties "
    Public Property BankingDepositDetail As BankingDeposit
        Get
            Return _bankingDepositDetail
        End Get
        Set(value As BankingDeposit)

            ' There is no change test and no notification: every assignment, even of the same
            ' value, clears _items.
            _bankingDepositDetail = value
            _items = Nothing

        End Set
    End Property

#End Region


#Region " Dictionary Access "
    Private _items As Dictionary(Of String, Object)
    <XmlIgnore()>
    Public Overrides ReadOnly Property Items As Dictionary(Of String, Object)
        Get
            ' Built on first read after construction or after the setter clears it, holding the
            ' single BankingDepositDetail entry.
            If _items Is Nothing Then
                _items = New Dictionary(Of String, Object)
                _items.Add("BankingDepositDetail", _bankingDepositDetail)
            End If
            Return _items
        End Get
    End Property
#End Region

    Private Shared _empty As OfflineBankingDepositRecord

    ''' <summary>
    ''' Gets an empty instance of an OfflineBankingDepositRecord object.
    ''' </summary>
    ''' <value></value>
    ''' <returns>The empty OfflineBankingDepositRecord</returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property Empty As OfflineBankingDepositRecord
        Get
            ' Created once and shared. Setting BankingDepositDetail to Nothing here only clears
            ' _items, because the field already starts as Nothing.
            If _empty Is Nothing Then
                _empty = New OfflineBankingDepositRecord
                With _empty
                    .BankingDepositDetail = Nothing
                End With
            End If
            Return _empty
        End Get
    End Property
End Class

<Serializable()>
Public Class OfflineBankingDepositRecordList
    Inherits List(Of OfflineBankingDepositRecord)

#Region " Constructors "
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Constructs a list from the reader, reading all rows
    ''' </summary>
    ''' <param name="reader"></param>
    Public Sub New(reader As IDataReader)
        ' Each iteration moves to the next row before building a record, and passes False so no
        ' record closes the reader mid-loop. A result with no rows yields an empty list.
        Do While reader.Read()
            MyBase.Add(New OfflineBankingDepositRecord(reader, False))
        Loop

        ' Closes the reader once all rows are consumed, unless it has already been closed.
        If Not reader.IsClosed Then
            reader.Close()
        End If

    End Sub

#End Region

#Region " List Operations "
    Public Function ToBusinessObjectList() As List(Of MxBusinessObject)
        ' Copies the current elements into a new list typed as the base class. Adding or removing
        ' items in either list later does not affect the other.
        Return New List(Of MxBusinessObject)(ToArray)
    End Function

#End Region


End Class
