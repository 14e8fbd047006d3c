' Holds one banking-close transaction summary of five values: two integer counts and three decimal
' amounts. It can be built directly, from the current row of an IDataReader, from an IDictionary,
' or copied from another instance. Property setters raise change notifications and discard the
' cached Items dictionary, so Items is rebuilt from current values on its next read.
' Integer.MinValue and Decimal.MinValue are the sentinel values used by the reader and dictionary
' constructors and by the shared Empty instance. PropertyInformation lists the five properties in
' the same order as Items, and the list types use that list to expose these objects through a data
' reader.
Imports Brinofen.Common.Domain
Imports RENVATEC.Utilities
Imports System.Xml.Serialization
Imports System.Data

<Serializable()>
Public Class BankingCloseTransaction
    Inherits EntityBase

#Region "Entity Constructors"
    Public Sub New()
    End Sub
    Public Sub New(totalTransactions As Integer, deletions As Decimal, reductions As Decimal, trainingMode As Decimal, totalCustomers As Integer)
        _totalTransactions = totalTransactions
        _deletions = deletions
        _reductions = reductions
        _trainingMode = trainingMode
        _totalCustomers = totalCustomers
    End Sub
    ''' <summary>
    ''' Reads only the reader's current row and never calls Read, so the caller must already have
    ''' positioned the reader on a row.
    ''' </summary>
    Public Sub New(reader As IDataReader, Optional closeAfterRead As Boolean = True)
        _totalTransactions = MxDataUtility.TryGetValueFromReader(reader, "TotalTransactions", Integer.MinValue)
        _deletions = MxDataUtility.TryGetValueFromReader(reader, "Deletions", Decimal.MinValue)
        _reductions = MxDataUtility.TryGetValueFromReader(reader, "Reductions", Decimal.MinValue)
        _trainingMode = MxDataUtility.TryGetValueFromReader(reader, "TrainingMode", Decimal.MinValue)
        _totalCustomers = MxDataUtility.TryGetValueFromReader(reader, "TotalCustomers", Integer.MinValue)
        ' Unlike the list constructors, this closes without first checking IsClosed; the list
        ' types pass False here and close the reader themselves.
        If closeAfterRead Then
            reader.Close()
        End If
    End Sub
    ''' <summary>
    ''' The same five keys and sentinels as the reader constructor, taken from a dictionary instead
    ''' of a row.
    ''' </summary>
    Public Sub New(dictionary As IDictionary)
        _totalTransactions = MxDataUtility.TryGetValueFromDictionary(dictionary, "TotalTransactions", Integer.MinValue)
        _deletions = MxDataUtility.TryGetValueFromDictionary(dictionary, "Deletions", Decimal.MinValue)
        _reductions = MxDataUtility.TryGetValueFromDictionary(dictionary, "Reductions", Decimal.MinValue)
        _trainingMode = MxDataUtility.TryGetValueFromDictionary(dictionary, "TrainingMode", Decimal.MinValue)
        _totalCustomers = MxDataUtility.TryGetValueFromDictionary(dictionary, "TotalCustomers", Integer.MinValue)
    End Sub
    ''' <summary>
    ''' Goes through the setters rather than the fields, so a change event is raised for each value
    ''' that differs from the new object's zero default. For example, a source TotalTransactions of
    ''' 5 raises TotalTransactions, while a source value of 0 raises nothing.
    ''' </summary>
    Public Sub New(source As BankingCloseTransaction)
        TotalTransactions = source.TotalTransactions
        Deletions = source.Deletions
        Reductions = source.Reductions
        TrainingMode = source.TrainingMode
        TotalCustomers = source.TotalCustomers
    End Sub
    <XmlIgnore()>
    Public Overrides ReadOnly Property Items As Dictionary(Of String, Object)
        Get
            ' Built lazily as a snapshot of the fields. Constructors write fields directly while
            ' _items is still Nothing, so the first read always sees the constructed values.
            If _items Is Nothing Then
                _items = New System.Collections.Generic.Dictionary(Of String, Object)()
                _items.Add("TotalTransactions", _totalTransactions)
                _items.Add("Deletions", _deletions)
                _items.Add("Reductions", _reductions)
                _items.Add("TrainingMode", _trainingMode)
                _items.Add("TotalCustomers", _totalCustomers)
            End If
            Return _items
        End Get
    End Property
#End Region

#Region "Entity Properties"
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _totalTransactions As Integer
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _deletions As Decimal
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _reductions As Decimal
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _trainingMode As Decimal
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _totalCustomers As Integer
    Private _items As Dictionary(Of String, Object)

    Public Overridable Property TotalTransactions As Integer
        Get
            Return _totalTransactions
        End Get
        Set(value As Integer)
            ' The event fires only on a real change, but the cache below is cleared on every set.
            If _totalTransactions <> value Then
                _totalTransactions = value
                OnPropertyChanged("TotalTransactions")
            End If
            ' Clearing the cache forces Items to rebuild; otherwise it would keep returning the
            ' values from before this set.
            _items = Nothing
        End Set
    End Property


    Public Overridable Property Deletions As Decimal
        Get
            Return _deletions
        End Get
        Set(value As Decimal)
            If _deletions <> value Then
                _deletions = value
                OnPropertyChanged("Deletions")
            End If
            _items = Nothing
        End Set
    End Property

    Public Overridable Property Reductions As Decimal
        Get
            Return _reductions
        End Get
        Set(value As Decimal)
            If _reductions <> value Then
                _reductions = value
                OnPropertyChanged("Reductions")
            End If
            _items = Nothing
        End Set
    End Property

    Public Overridable Property TrainingMode As Decimal
        Get
            Return _trainingMode
        End Get
        Set(value As Decimal)
            If _trainingMode <> value Then
                _trainingMode = value
                OnPropertyChanged("TrainingMode")
            End If
            _items = Nothing
        End Set
    End Property

    Public Overridable Property TotalCustomers As Integer
        Get
            Return _totalCustomers
        End Get
        Set(value As Integer)
            If _totalCustomers <> value Then
                _totalCustomers = value
                OnPropertyChanged("TotalCustomers")
            End If
            _items = Nothing
        End Set
    End Property

#End Region

#Region "Entity Built-ins"
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private Shared _empty As BankingCloseTransaction
    Public Shared ReadOnly Property Empty As BankingCloseTransaction
        Get
            ' Created once and shared. Because its properties stay settable, changing them alters
            ' what every later read of Empty returns.
            If _empty Is Nothing Then
                _empty = New BankingCloseTransaction()
                _empty.TotalTransactions = Integer.MinValue
                _empty.Deletions = Decimal.MinValue
                _empty.Reductions = Decimal.MinValue
                _empty.TrainingMode = Decimal.MinValue
                _empty.TotalCustomers = Integer.MinValue
            End If
            Return _empty
        End Get
    End Property

    ''' <summary>
    ''' Builds a new collection by reflection on each call, in the same property order as the Items
    ''' keys.
    ''' </summary>
    Public Shared Function PropertyInformation() As PropertyInfoCollection
        Dim p As New PropertyInfoCollection
        Dim t As Type = GetType(BankingCloseTransaction)
        p.Add(t.GetProperty("TotalTransactions"))
        p.Add(t.GetProperty("Deletions"))
        p.Add(t.GetProperty("Reductions"))
        p.Add(t.GetProperty("TrainingMode"))
        p.Add(t.GetProperty("TotalCustomers"))
        Return p
    End Function

    ''' <summary>
    ''' Returns the same property list as PropertyInformation; CreateReader in the list type passes
    ''' it to the data reader.
    ''' </summary>
    Public Shared Function ReaderPropertyInformation() As PropertyInfoCollection
        Dim props As PropertyInfoCollection = PropertyInformation()
        Return props
    End Function
#End Region
End Class
