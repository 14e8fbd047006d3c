' Holds one cheque transaction record as a serializable business object, built from explicit
' values, a DataRow, the current row of an IDataReader, or an IDictionary keyed by column name.
' Each property setter clears the cached _items dictionary, so Items rebuilds its name-to-value
' snapshot the next time it is read. Absent numeric and date values are given Long.MinValue,
' Integer.MinValue, Double.MinValue or MxConstants.DATETIME_NULL as defaults, the same markers the
' shared Empty instance carries. TransactionChequeList fills itself by calling the per-row
' constructors and can hand its contents back as a list of the base business object type.
Imports System
Imports System.Data
Imports System.Collections
Imports System.Collections.Generic
Imports RENVATEC.Utilities

<Serializable()> _
Public Class TransactionCheque
    Inherits MxBusinessObject

#Region "Properties"

    Private _transactionChequeID As Long
    ''' <summary>
    ''' Every setter in this region follows the same pattern: store the value, then set _items to
    ''' Nothing so Items cannot keep returning a dictionary that holds the old value.
    ''' </summary>
    Public Property TransactionChequeID() As Long
        Get
            Return _transactionChequeID
        End Get
        Set(ByVal Value As Long)
            _transactionChequeID = Value
            _items = Nothing
        End Set
    End Property

    Private _entityID As Long
    Public Property EntityID() As Long
        Get
            Return _entityID
        End Get
        Set(ByVal Value As Long)
            _entityID = Value
            _items = Nothing
        End Set
    End Property

    Private _entityTypeID As Long
    Public Property EntityTypeID() As Long
        Get
            Return _entityTypeID
        End Get
        Set(ByVal Value As Long)
            _entityTypeID = Value
            _items = Nothing
        End Set
    End Property

    Private _ownerEntityID As Long
    Public Property OwnerEntityID() As Long
        Get
            Return _ownerEntityID
        End Get
        Set(ByVal Value As Long)
            _ownerEntityID = Value
            _items = Nothing
        End Set
    End Property

    ''' <summary>
    ''' FiscalYear is text, not a number; when unset it is Nothing from a row or reader but
    ''' String.Empty from a dictionary or from Empty.
    ''' </summary>
    Private _fiscalYear As String
    Public Property FiscalYear() As String
        Get
            Return _fiscalYear
        End Get
        Set(ByVal Value As String)
            _fiscalYear = Value
            _items = Nothing
        End Set
    End Property

    ''' <summary>
    ''' No ordering between StartDate and EndDate is checked here; an unset date uses
    ''' MxConstants.DATETIME_NULL rather than the DateTime default.
    ''' </summary>
    Private _startDate As DateTime
    Public Property StartDate() As DateTime
        Get
            Return _startDate
        End Get
        Set(ByVal Value As DateTime)
            _startDate = Value
            _items = Nothing
        End Set
    End Property

    Private _endDate As DateTime
    Public Property EndDate() As DateTime
        Get
            Return _endDate
        End Get
        Set(ByVal Value As DateTime)
            _endDate = Value
            _items = Nothing
        End Set
    End Property

    Private _periodNo As Integer
    Public Property PeriodNo() As Integer
        Get
            Return _periodNo
        End Get
        Set(ByVal Value As Integer)
            _periodNo = Value
            _items = Nothing
        End Set
    End Property

    Private _transactionCashDepositID As Long
    Public Property TransactionCashDepositID() As Long
        Get
            Return _transactionCashDepositID
        End Get
        Set(ByVal Value As Long)
            _transactionCashDepositID = Value
            _items = Nothing
        End Set
    End Property

    Private _bank As String
    Public Property Bank() As String
        Get
            Return _bank
        End Get
        Set(ByVal Value As String)
            _bank = Value
            _items = Nothing
        End Set
    End Property

    Private _chequeNumber As Long
    Public Property ChequeNumber() As Long
        Get
            Return _chequeNumber
        End Get
        Set(ByVal Value As Long)
            _chequeNumber = Value
            _items = Nothing
        End Set
    End Property

    ''' <summary>
    ''' TotalAmount is a Double, so amounts are binary floating point; Double.MinValue is the marker
    ''' used for an amount that was not supplied.
    ''' </summary>
    Private _totalAmount As Double
    Public Property TotalAmount() As Double
        Get
            Return _totalAmount
        End Get
        Set(ByVal Value As Double)
            _totalAmount = Value
            _items = Nothing
        End Set
    End Property

    Private _comments As String
    Public Property Comments() As String
        Get
            Return _comments
        End Get
        Set(ByVal Value As String)
            _comments = Value
            _items = Nothing
        End Set
    End Property

#End Region

#Region "Constructors"

    ''' <summary>
    ''' Leaves every field at its type default (0, Nothing, DateTime.MinValue); Empty starts from
    ''' this and then assigns its marker values through the setters.
    ''' </summary>
    Sub New()

    End Sub

    ''' <summary>
    ''' Assigns the fields directly rather than through the setters; _items is still Nothing on a
    ''' new object, so the first Items read reflects these values.
    ''' </summary>
    Public Sub New( _
        ByVal transactionChequeID As Long, 
        ByVal entityID As Long, 
        ByVal entityTypeID As Long, 
        ByVal ownerEntityID As Long, 
        ByVal fiscalYear As String, 
        ByVal startDate As DateTime, 
        ByVal endDate As DateTime, 
        ByVal periodNo As Integer, 
        ByVal transactionCashDepositID As Long, 
        ByVal bank As String, 
        ByVal chequeNumber As Long, 
        ByVal totalAmount As Double, 
        ByVal comments As String        )

        _transactionChequeID = transactionChequeID
        _entityID = entityID
        _entityTypeID = entityTypeID
        _ownerEntityID = ownerEntityID
        _fiscalYear = fiscalYear
        _startDate = startDate
        _endDate = endDate
        _periodNo = periodNo
        _transactionCashDepositID = transactionCashDepositID
        _bank = bank
        _chequeNumber = chequeNumber
        _totalAmount = totalAmount
        _comments = comments

    End Sub

    ''' <summary>
    ''' Reads each column by name from the row, passing a default of the field's type: the MinValue
    ''' of its numeric type, MxConstants.DATETIME_NULL for dates, and Nothing for the three strings,
    ''' which go through the explicit Of String overload.
    ''' </summary>
    Public Sub New(ByVal row As DataRow)

        _transactionChequeID = MxDataUtility.TryGetValueFromRow(row, "TransactionChequeID", Long.MinValue)
        _entityID = MxDataUtility.TryGetValueFromRow(row, "EntityID", Long.MinValue)
        _entityTypeID = MxDataUtility.TryGetValueFromRow(row, "EntityTypeID", Long.MinValue)
        _ownerEntityID = MxDataUtility.TryGetValueFromRow(row, "OwnerEntityID", Long.MinValue)
        _fiscalYear = MxDataUtility.TryGetValueFromRow(Of String)(row, "FiscalYear", Nothing)
        _startDate = MxDataUtility.TryGetValueFromRow(row, "StartDate", MxConstants.DATETIME_NULL)
        _endDate = MxDataUtility.TryGetValueFromRow(row, "EndDate", MxConstants.DATETIME_NULL)
        _periodNo = MxDataUtility.TryGetValueFromRow(row, "PeriodNo", Integer.MinValue)
        _transactionCashDepositID = MxDataUtility.TryGetValueFromRow(row, "TransactionCashDepositID", Long.MinValue)
        _bank = MxDataUtility.TryGetValueFromRow(Of String)(row, "Bank", Nothing)
        _chequeNumber = MxDataUtility.TryGetValueFromRow(row, "ChequeNumber", Long.MinValue)
        _totalAmount = MxDataUtility.TryGetValueFromRow(row, "TotalAmount", Double.MinValue)
        _comments = MxDataUtility.TryGetValueFromRow(Of String)(row, "Comments", Nothing)

    End Sub

    ''' <summary>
    ''' Reads only the reader's current row, so the caller must already have called Read and had it
    ''' return True. With closeAfterRead left at True the reader is closed afterwards and yields no
    ''' further rows; TransactionChequeList passes False so it can keep looping.
    ''' </summary>
    Public Sub New(ByVal reader As IDataReader, Optional ByVal closeAfterRead As Boolean = True)

        _transactionChequeID = MxDataUtility.TryGetValueFromReader(reader, "TransactionChequeID", Long.MinValue)
        _entityID = MxDataUtility.TryGetValueFromReader(reader, "EntityID", Long.MinValue)
        _entityTypeID = MxDataUtility.TryGetValueFromReader(reader, "EntityTypeID", Long.MinValue)
        _ownerEntityID = MxDataUtility.TryGetValueFromReader(reader, "OwnerEntityID", Long.MinValue)
        _fiscalYear = MxDataUtility.TryGetValueFromReader(Of String)(reader, "FiscalYear", Nothing)
        _startDate = MxDataUtility.TryGetValueFromReader(reader, "StartDate", MxConstants.DATETIME_NULL)
        _endDate = MxDataUtility.TryGetValueFromReader(reader, "EndDate", MxConstants.DATETIME_NULL)
        _periodNo = MxDataUtility.TryGetValueFromReader(reader, "PeriodNo", Integer.MinValue)
        _transactionCashDepositID = MxDataUtility.TryGetValueFromReader(reader, "TransactionCashDepositID", Long.MinValue)
        _bank = MxDataUtility.TryGetValueFromReader(Of String)(reader, "Bank", Nothing)
        _chequeNumber = MxDataUtility.TryGetValueFromReader(reader, "ChequeNumber", Long.MinValue)
        _totalAmount = MxDataUtility.TryGetValueFromReader(reader, "TotalAmount", Double.MinValue)
        _comments = MxDataUtility.TryGetValueFromReader(Of String)(reader, "Comments", Nothing)

        If closeAfterRead Then
            reader.Close()
        End If

    End Sub

    ''' <summary>
    ''' Same keys and numeric defaults as the row and reader constructors, but the three string
    ''' fields default to String.Empty instead of Nothing, so a test against Nothing gives different
    ''' results depending on which constructor built the object.
    ''' </summary>
    Public Sub New(ByVal dictionary As IDictionary)

        _transactionChequeID = MxDataUtility.TryGetValueFromDictionary(dictionary, "TransactionChequeID", Long.MinValue)
        _entityID = MxDataUtility.TryGetValueFromDictionary(dictionary, "EntityID", Long.MinValue)
        _entityTypeID = MxDataUtility.TryGetValueFromDictionary(dictionary, "EntityTypeID", Long.MinValue)
        _ownerEntityID = MxDataUtility.TryGetValueFromDictionary(dictionary, "OwnerEntityID", Long.MinValue)
        _fiscalYear = MxDataUtility.TryGetValueFromDictionary(dictionary, "FiscalYear", String.Empty)
        _startDate = MxDataUtility.TryGetValueFromDictionary(dictionary, "StartDate", MxConstants.DATETIME_NULL)
        _endDate = MxDataUtility.TryGetValueFromDictionary(dictionary, "EndDate", MxConstants.DATETIME_NULL)
        _periodNo = MxDataUtility.TryGetValueFromDictionary(dictionary, "PeriodNo", Integer.MinValue)
        _transactionCashDepositID = MxDataUtility.TryGetValueFromDictionary(dictionary, "TransactionCashDepositID", Long.MinValue)
        _bank = MxDataUtility.TryGetValueFromDictionary(dictionary, "Bank", String.Empty)
        _chequeNumber = MxDataUtility.TryGetValueFromDictionary(dictionary, "ChequeNumber", Long.MinValue)
        _totalAmount = MxDataUtility.TryGetValueFromDictionary(dictionary, "TotalAmount", Double.MinValue)
        _comments = MxDataUtility.TryGetValueFromDictionary(dictionary, "Comments", String.Empty)

    End Sub

#End Region

#Region "Functions and Subs"

    ' Items property
    ' A convenience property that builds a collection of all the
    ' business object's properties and their values and returns them as a dictionary.

    <System.Xml.Serialization.XmlIgnore()> _
    Public Overrides ReadOnly Property Items As Dictionary(Of String, Object)
        Get

            ' Built lazily, only when _items is Nothing, which is the state after construction and
            ' after any setter runs. Add throws ArgumentException on a repeated key, so the
            ' thirteen names must stay distinct. Values are boxed at build time: setting
            ' TotalAmount from 10 to 12.5 later clears _items, and the next read yields a new
            ' dictionary holding 12.5.
            If _items Is Nothing Then
                _items = New Dictionary(Of String, Object)
                _items.Add("TransactionChequeID", _transactionChequeID)
                _items.Add("EntityID", _entityID)
                _items.Add("EntityTypeID", _entityTypeID)
                _items.Add("OwnerEntityID", _ownerEntityID)
                _items.Add("FiscalYear", _fiscalYear)
                _items.Add("StartDate", _startDate)
                _items.Add("EndDate", _endDate)
                _items.Add("PeriodNo", _periodNo)
                _items.Add("TransactionCashDepositID", _transactionCashDepositID)
                _items.Add("Bank", _bank)
                _items.Add("ChequeNumber", _chequeNumber)
                _items.Add("TotalAmount", _totalAmount)
                _items.Add("Comments", _comments)

            End If

            ' Returns the cached instance itself, so repeated reads with no set in between give
            ' the same dictionary object.
            Return _items

        End Get
    End Property
    ''' <summary>
    ''' Only two places write this: the setters, which clear it, and Items, which fills it.
    ''' </summary>
    Private _items As Dictionary(Of String, Object) = Nothing

    Private Shared _empty As TransactionCheque

    Public Shared ReadOnly Property Empty As TransactionCheque
        Get

            ' First call only: builds the instance and assigns marker values through the setters,
            ' which also clear its _items. Every later call returns this same object, so any
            ' change a caller makes to it is seen by every other user of Empty.
            If _empty Is Nothing Then
                _empty = New TransactionCheque()

                With _empty
                    .TransactionChequeID = Long.MinValue
                    .EntityID = Long.MinValue
                    .EntityTypeID = Long.MinValue
                    .OwnerEntityID = Long.MinValue
                    ' Strings use String.Empty here, matching the dictionary constructor rather
                    ' than the row and reader ones.
                    .FiscalYear = String.Empty
                    .StartDate = MxConstants.DATETIME_NULL
                    .EndDate = MxConstants.DATETIME_NULL
                    .PeriodNo = Integer.MinValue
                    .TransactionCashDepositID = Long.MinValue
                    .Bank = String.Empty
                    .ChequeNumber = Long.MinValue
                    .TotalAmount = Double.MinValue
                    .Comments = String.Empty
                End With
            End If

            Return _empty
        End Get
    End Property

#End Region

End Class

''' <summary>
''' Represents a list of TransactionCheque business objects.
''' </summary>
<Serializable()> _
Public Class TransactionChequeList
    Inherits List(Of TransactionCheque)

#Region "Constructors"

    ''' <summary>
    ''' Build a new collection.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Build a new collection from a data reader.
    ''' </summary>
    ''' <param name="reader">A DataReader containing a collection of items.</param>
    Public Sub New(ByVal reader As IDataReader)
        ' Each Read moves to the next row, and the item constructor reads that row with
        ' closeAfterRead False; closing inside the loop would stop it after the first item. An
        ' empty result adds nothing and leaves the list empty.
        Do While reader.Read()
            MyBase.Add(New TransactionCheque(reader, False))
        Loop

        ' Closes the reader once rows are exhausted unless it is already closed, so the caller
        ' cannot read from it after this constructor.
        If (Not reader.IsClosed) Then reader.Close()
    End Sub

    ''' <summary>
    ''' Build a new collection from a data table.
    ''' </summary>
    ''' <param name="table">A DataTable containing a collection of items.</param>
    Public Sub New(ByVal table As DataTable)
        ' Adds one item per row, in table order.
        For Each row As DataRow In table.Rows
            MyBase.Add(New TransactionCheque(row))
        Next
    End Sub

#End Region

#Region "Methods"

    ''' <summary>
    ''' Copies the items into a new list typed as the base class; the entries are the same object
    ''' references, so editing an item through the returned list changes it here too, while adding
    ''' or removing entries does not.
    ''' </summary>
    Public Function ToBusinessObjectList() As List(Of MxBusinessObject)
        Return New List(Of MxBusinessObject)(ToArray())
    End Function

#End Region

End Class
