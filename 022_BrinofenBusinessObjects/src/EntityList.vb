' Maps database rows for entities and their related records (status, culture, currency, user and
' zone) into business objects, and collects those objects into typed lists. Each record class
' keeps private fields behind properties, and every setter clears a lazily built Items dictionary.
' A record can be built from explicit values, from the current row of an IDataReader, or from an
' IDictionary, and a shared Empty instance holds sentinel values. Each list class calls Read in a
' loop and builds one record per row with closeAfterRead False, so the reader stays open until the
' list closes it once at the end. Lists can also be converted to base-typed lists, and EntityList
' and EntityUserList can be exposed through MxBusinessObjectDataReader.
Option Strict On
Option Explicit On

Imports System.Collections.Generic
Imports System.Collections.ObjectModel
Imports System.ComponentModel

Imports System.Data
Imports System.Data.Common
Imports System.Reflection
Imports System.Xml.Serialization
Imports RENVATEC.Utilities
Imports Brinofen.Common.Domain


''' -------------------------------------------------------------------------
''' <summary>
''' Entity List
''' </summary>
<Serializable()> _
Public Class EntityList
    Inherits List(Of Entity)

#Region "Construction"
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Copies the elements of the given sequence in enumeration order. The sequence itself is not
    ''' kept, so later adds or removes on it do not reach this list.
    ''' </summary>
    Public Sub New(ByVal collection As IEnumerable(Of Entity))
        MyBase.New(collection)
    End Sub

    ''' <summary>
    ''' Reads every remaining row and then closes the reader, by chaining to the two-argument form
    ''' with closeAfterRead True.
    ''' </summary>
    Public Sub New(ByVal reader As IDataReader)
        Me.New(reader, True)
    End Sub

    ''' <summary>
    ''' Consumes the reader from its current position to the end, adding one Entity per row in row
    ''' order; a reader with no rows left gives an empty list. With closeAfterRead False the reader
    ''' is exhausted but still open, and closing it is then the caller's job.
    ''' </summary>
    Public Sub New(ByVal reader As IDataReader, ByVal closeAfterRead As Boolean)

        ' Each Read call advances one row, so each Entity is built from exactly one row; the loop
        ' ends at the first Read that returns False.
        While reader.Read
            ' don't close
            Me.Add(New Entity(reader, False))
        End While

        ' The IsClosed check avoids closing a reader that is already closed; when closeAfterRead
        ' is False nothing is closed here.
        If Not reader.IsClosed Then
            If closeAfterRead Then
                reader.Close()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Builds one Entity per DataRow in the table's row order; a table with no rows gives an empty
    ''' list.
    ''' </summary>
    Public Sub New(ByVal table As DataTable)
        For Each dr As DataRow In table.Rows
            Me.Add(New Entity(dr))
        Next
    End Sub
#End Region

    ''' <summary>
    ''' Returns a new list typed as EntityBase, filled from a snapshot array of this list. Adding to
    ''' or removing from the returned list does not change this one.
    ''' </summary>
    Public Function ToBaseList() As List(Of EntityBase)
        Return New List(Of EntityBase)(ToArray)
    End Function


#Region "CreateReader"
    ''' <summary>
    ''' Each call creates a new MxBusinessObjectDataReader over this same list, passing
    ''' Entity.ReaderPropertyInformation alongside it.
    ''' </summary>
    Public Function CreateReader() As MxBusinessObjectDataReader(Of Entity)
        Return New MxBusinessObjectDataReader(Of Entity)(Me, Entity.ReaderPropertyInformation)
    End Function
#End Region

End Class


''' -------------------------------------------------------------------------
<Serializable()> _
Public Class EntityAndStatus
    Inherits MxBusinessObject

#Region "Fields"

    ''' <summary>
    ''' Backing fields for the properties below. When a record is built from a reader or a
    ''' dictionary, or through Empty, unset ids hold Long.MinValue, the period number holds
    ''' Integer.MinValue and the dates hold MxConstants.DATETIME_NULL.
    ''' </summary>
    Private _entityID As Long
    Private _entity As String
    Private _entityTypeID As Long
    Private _ownerEntityID As Long
    Private _currency As Long
    Private _currentFiscalYear As String
    Private _currentStartDate As Date
    Private _currentEndDate As Date
    Private _currentPeriodNo As Integer

#End Region

    ''' <summary>
    ''' Gets/sets database field EntityID.
    ''' </summary>
    Public Property EntityID() As Long
        Get
            Return _entityID
        End Get

        Set(ByVal value As Long)
            ' Clearing _items makes the next read of Items rebuild the dictionary from the current
            ' field values. Every setter in these classes does the same; without it, Items would
            ' keep reporting the value held before the change.
            _entityID = value
            _items = Nothing
        End Set
    End Property

    ''' <summary>
    ''' Gets/sets database field Entity.
    ''' </summary>
    Public Property Entity() As String
        Get
            Return _entity
        End Get

        Set(ByVal value As String)
            _entity = value
            _items = Nothing
        End Set
    End Property

    ''' <summary>
    ''' Gets/sets database field EntityTypeID.
    ''' </summary>
    Public Property EntityTypeID() As Long
        Get
            Return _entityTypeID
        End Get

        Set(ByVal value As Long)
            _entityTypeID = value
            _items = Nothing
        End Set
    End Property

    ''' <summary>
    ''' Gets/sets database field OwnerEntityID.
    ''' </summary>
    Public Property OwnerEntityID() As Long
        Get
            Return _ownerEntityID
        End Get

        Set(ByVal value As Long)
            _ownerEntityID = value
            _items = Nothing
        End Set
    End Property

    ''' <summary>
    ''' Gets/sets database field Currency.
    ''' </summary>
    Public Property Currency() As Long
        Get
            Return _currency
        End Get

        Set(ByVal value As Long)
            _currency = value
            _items = Nothing
        End Set
    End Property

    ''' <summary>
    ''' Gets/sets database field CurrentFiscalYear.
    ''' </summary>
    Public Property CurrentFiscalYear() As String
        Get
            Return _currentFiscalYear
        End Get

        Set(ByVal value As String)
            _currentFiscalYear = value
            _items = Nothing
        End Set
    End Property

    ''' <summary>
    ''' Gets/sets database field CurrentStartDate.
    ''' </summary>
    Public Property CurrentStartDate() As Date
        Get
            Return _currentStartDate
        End Get

        Set(ByVal value As Date)
            _currentStartDate = value
            _items = Nothing
        End Set
    End Property

    ''' <summary>
    ''' Gets/sets database field CurrentEndDate.
    ''' </summary>
    Public Property CurrentEndDate() As Date
        Get
            Return _currentEndDate
        End Get

        Set(ByVal value As Date)
            _currentEndDate = value
            _items = Nothing
        End Set
    End Property

    ''' <summary>
    ''' Gets/sets database field CurrentPeriodNo.
    ''' </summary>
    Public Property CurrentPeriodNo() As Integer
        Get
            Return _currentPeriodNo
        End Get

        Set(ByVal value As Integer)
            _currentPeriodNo = value
            _items = Nothing
        End Set
    End Property

#Region "Construction"
    Public Sub New()
    End Sub


    ''' <summary>
    ''' Writes the fields directly, not through the properties. _items is still Nothing during
    ''' construction, so no cache reset is needed.
    ''' </summary>
    Public Sub New(ByVal entityID As Long, ByVal entity As String, ByVal entityTypeID As Long, ByVal ownerEntityID As Long, ByVal currency As Long, ByVal currentFiscalYear As String, ByVal currentStartDate As Date, ByVal currentEndDate As Date, ByVal currentPeriodNo As Integer)
        _entityID = entityID
        _entity = entity
        _entityTypeID = entityTypeID
        _ownerEntityID = ownerEntityID
        _currency = currency
        _currentFiscalYear = currentFiscalYear
        _currentStartDate = currentStartDate
        _currentEndDate = currentEndDate
        _currentPeriodNo = currentPeriodNo
    End Sub


    ''' <summary>
    ''' Reads only the current row, so the caller must already have called Read and got True. Each
    ''' column is fetched by name with a fallback passed alongside it: Long.MinValue for the ids and
    ''' Currency, Nothing for the strings, MxConstants.DATETIME_NULL for the dates and
    ''' Integer.MinValue for the period number.
    ''' </summary>
    Public Sub New(ByVal reader As IDataReader, Optional ByVal closeAfterRead As Boolean = True)
        _entityID = MxDataUtility.TryGetValueFromReader(Of Long)(reader, "EntityID", Long.MinValue)
        _entity = MxDataUtility.TryGetValueFromReader(Of String)(reader, "Entity", Nothing)
        _entityTypeID = MxDataUtility.TryGetValueFromReader(Of Long)(reader, "EntityTypeID", Long.MinValue)
        _ownerEntityID = MxDataUtility.TryGetValueFromReader(Of Long)(reader, "OwnerEntityID", Long.MinValue)
        _currency = MxDataUtility.TryGetValueFromReader(Of Long)(reader, "Currency", Long.MinValue)
        _currentFiscalYear = MxDataUtility.TryGetValueFromReader(Of String)(reader, "CurrentFiscalYear", Nothing)
        _currentStartDate = MxDataUtility.TryGetValueFromReader(Of Date)(reader, "CurrentStartDate", MxConstants.DATETIME_NULL)
        _currentEndDate = MxDataUtility.TryGetValueFromReader(Of Date)(reader, "CurrentEndDate", MxConstants.DATETIME_NULL)
        _currentPeriodNo = MxDataUtility.TryGetValueFromReader(Of Integer)(reader, "CurrentPeriodNo", Integer.MinValue)

        ' Closing is the default, so reading a single record ends the reader. The list classes
        ' pass False so they can keep calling Read for the following rows.
        If closeAfterRead Then
            reader.Close()
        End If

    End Sub


    ''' <summary>
    ''' Uses the same key names as the reader columns, but the two string fields are given
    ''' String.Empty here instead of Nothing. A record from this path and one from the reader path
    ''' can therefore hold different values for Entity and CurrentFiscalYear, so code that tests for
    ''' only one of the two may miss the other.
    ''' </summary>
    Public Sub New(ByVal dictionary As IDictionary)
        _entityID = MxDataUtility.TryGetValueFromDictionary(Of Long)(dictionary, "EntityID", Long.MinValue)
        _entity = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "Entity", String.Empty)
        _entityTypeID = MxDataUtility.TryGetValueFromDictionary(Of Long)(dictionary, "EntityTypeID", Long.MinValue)
        _ownerEntityID = MxDataUtility.TryGetValueFromDictionary(Of Long)(dictionary, "OwnerEntityID", Long.MinValue)
        _currency = MxDataUtility.TryGetValueFromDictionary(Of Long)(dictionary, "Currency", Long.MinValue)
        _currentFiscalYear = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "CurrentFiscalYear", String.Empty)
        _currentStartDate = MxDataUtility.TryGetValueFromDictionary(Of Date)(dictionary, "CurrentStartDate", MxConstants.DATETIME_NULL)
        _currentEndDate = MxDataUtility.TryGetValueFromDictionary(Of Date)(dictionary, "CurrentEndDate", MxConstants.DATETIME_NULL)
        _currentPeriodNo = MxDataUtility.TryGetValueFromDictionary(Of Integer)(dictionary, "CurrentPeriodNo", Integer.MinValue)

    End Sub

#End Region

#Region "Overridden Items Property"

    ''' <summary>
    ''' Cache of field values keyed by property name. It is built on the first read of Items and set
    ''' back to Nothing by every setter.
    ''' </summary>
    Private _items As Dictionary(Of String, Object)

    ''' <summary>
    ''' XmlIgnore keeps this derived dictionary out of XML serialization, so only the properties
    ''' carry the state.
    ''' </summary>
    <XmlIgnore()> _
    Public Overrides ReadOnly Property Items() As Dictionary(Of String, Object)
        Get
            ' Example: after EntityID = 5, _items is Nothing, so this branch builds a new
            ' dictionary in which "EntityID" maps to 5. A second read returns that same dictionary
            ' without rebuilding it. The entries are separate from the fields, so changing an
            ' entry in the returned dictionary does not change the record.
            If _items Is Nothing Then
                _items = New Dictionary(Of String, Object)
                _items.Add("EntityID", _entityID)
                _items.Add("Entity", _entity)
                _items.Add("EntityTypeID", _entityTypeID)
                _items.Add("OwnerEntityID", _ownerEntityID)
                _items.Add("Currency", _currency)
                _items.Add("CurrentFiscalYear", _currentFiscalYear)
                _items.Add("CurrentStartDate", _currentStartDate)
                _items.Add("CurrentEndDate", _currentEndDate)
                _items.Add("CurrentPeriodNo", _currentPeriodNo)
            End If

            Return _items
        End Get
    End Property
#End Region

#Region "Empty"

    ''' <summary>
    ''' One instance shared by all callers, created on the first access of Empty.
    ''' </summary>
    Private Shared _empty As EntityAndStatus

    ''' <summary>
    ''' Fills every field with its sentinel. The instance has public setters, so changing a property
    ''' on Empty changes it for every later caller. Each assignment in the With block also clears
    ''' _items, which costs nothing because the cache has not been built yet.
    ''' </summary>
    Public Shared ReadOnly Property Empty() As EntityAndStatus
        Get
            If _empty Is Nothing Then
                _empty = New EntityAndStatus
                With _empty
                    .EntityID = Long.MinValue
                    .Entity = String.Empty
                    .EntityTypeID = Long.MinValue
                    .OwnerEntityID = Long.MinValue
                    .Currency = Long.MinValue
                    .CurrentFiscalYear = String.Empty
                    .CurrentStartDate = MxConstants.DATETIME_NULL
                    .CurrentEndDate = MxConstants.DATETIME_NULL
                    .CurrentPeriodNo = Integer.MinValue
                End With
            End If

            Return _empty
        End Get
    End Property
#End Region

End Class


''' -------------------------------------------------------------------------
<Serializable()> _
Public Class EntityAndStatusList
    Inherits List(Of EntityAndStatus)

#Region "Construction"

    Public Sub New()
        MyBase.New()
    End Sub


    ''' <summary>
    ''' Unlike EntityList, this class has no option to keep the reader open. After the loop the
    ''' reader is closed if it is still open, even when no rows were read.
    ''' </summary>
    Public Sub New(ByVal reader As IDataReader)
        MyBase.New()
        While reader.Read
            ' don't close the reader upon completion
            Me.Add(New EntityAndStatus(reader, False))
        End While

        If Not reader.IsClosed Then
            reader.Close()
        End If

    End Sub
#End Region

#Region "ToBusinessObjectList"
    ''' <summary>
    ''' Returns a new list typed as MxBusinessObject, filled from a snapshot array. The element
    ''' objects are the same ones held by this list, but adds and removes on either list do not
    ''' affect the other.
    ''' </summary>
    Public Function ToBusinessObjectList() As List(Of MxBusinessObject)
        Return New List(Of MxBusinessObject)(ToArray)
    End Function
#End Region

End Class


''' -------------------------------------------------------------------------
<Serializable()> _
Public Class EntityCulture
    Inherits MxBusinessObject

#Region "Fields"

    Private _entityID As Long
    Private _cultureCode As String

#End Region

    ''' <summary>
    ''' Gets/sets database field EntityID.
    ''' </summary>
    Public Property EntityID() As Long
        Get
            Return _entityID
        End Get

        Set(ByVal value As Long)
            _entityID = value
            _items = Nothing
        End Set
    End Property

    ''' <summary>
    ''' Gets/sets database field CultureCode.
    ''' </summary>
    Public Property CultureCode() As String
        Get
            Return _cultureCode
        End Get

        Set(ByVal value As String)
            _cultureCode = value
            _items = Nothing
        End Set
    End Property

#Region "Construction"

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Writes the fields directly, so no cache reset is needed: _items starts as Nothing.
    ''' </summary>
    Public Sub New(ByVal entityID As Long, ByVal cultureCode As String)
        _entityID = entityID
        _cultureCode = cultureCode
    End Sub

    ''' <summary>
    ''' Reads EntityID and CultureCode from the current row, which the caller must already have
    ''' reached with Read. CultureCode is given Nothing here, while the dictionary constructor gives
    ''' it String.Empty.
    ''' </summary>
    Public Sub New(ByVal reader As IDataReader, Optional ByVal closeAfterRead As Boolean = True)
        _entityID = MxDataUtility.TryGetValueFromReader(Of Long)(reader, "EntityID", Long.MinValue)
        _cultureCode = MxDataUtility.TryGetValueFromReader(Of String)(reader, "CultureCode", Nothing)
        If closeAfterRead Then
            reader.Close()
        End If

    End Sub

    ''' <summary>
    ''' Looks up the same key names as the reader columns, giving Long.MinValue for EntityID and
    ''' String.Empty for CultureCode.
    ''' </summary>
    Public Sub New(ByVal dictionary As IDictionary)
        _entityID = MxDataUtility.TryGetValueFromDictionary(Of Long)(dictionary, "EntityID", Long.MinValue)
        _cultureCode = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "CultureCode", String.Empty)

    End Sub


    ''' <summary>
    ''' Initializes a new instance of the <see cref="EntityCulture"/> class.
    ''' </summary>
    ''' <param name="source">The source.</param>
    Public Sub New(ByVal source As EntityCulture)
        ' Copies through the properties, so each assignment also clears _items. The copy starts
        ' with no cache and builds its own on its first read of Items, so it never shares the
        ' source's dictionary.
        Me.EntityID = source.EntityID
        Me.CultureCode = source.CultureCode

    End Sub

#End Region

#Region "Overridden Items Property"

    Private _items As Dictionary(Of String, Object)

    <XmlIgnore()> _
    Public Overrides ReadOnly Property Items() As Dictionary(Of String, Object)
        Get
            ' Builds exactly two entries, keyed by the property names, from the current field
            ' values.
            If _items Is Nothing Then
                _items = New Dictionary(Of String, Object)
                _items.Add("EntityID", _entityID)
                _items.Add("CultureCode", _cultureCode)
            End If

            Return _items
        End Get
    End Property

#End Region

#Region "Empty"

    Private Shared _empty As EntityCulture

    ''' <summary>
    ''' Shared sentinel instance built on first access. As with the other Empty properties, changing
    ''' one of its properties changes it for every caller.
    ''' </summary>
    Public Shared ReadOnly Property Empty() As EntityCulture
        Get
            If _empty Is Nothing Then
                _empty = New EntityCulture
                With _empty
                    .EntityID = Long.MinValue
                    .CultureCode = String.Empty
                End With
            End If

            Return _empty
        End Get
    End Property

#End Region

End Class


''' -------------------------------------------------------------------------
<Serializable()> _
Public Class EntityCultureList
    Inherits List(Of EntityCulture)

#Region "Construction"

    Public Sub New()
        MyBase.New()
    End Sub


    ''' <summary>
    ''' Builds one EntityCulture per remaining row and then closes the reader if it is still open; a
    ''' reader with no rows left gives an empty, closed result.
    ''' </summary>
    Public Sub New(ByVal reader As IDataReader)
        MyBase.New()
        While reader.Read
            ' don't close the reader upon completion
            Me.Add(New EntityCulture(reader, False))
        End While

        If Not reader.IsClosed Then
            reader.Close()
        End If

    End Sub
#End Region

#Region "ToBusinessObjectList"
    ''' <summary>
    ''' New list typed as MxBusinessObject, built from a snapshot array of this list. The two lists
    ''' share elements but not membership.
    ''' </summary>
    Public Function ToBusinessObjectList() As List(Of MxBusinessObject)
        Return New List(Of MxBusinessObject)(ToArray)
    End Function
#End Region

End Class


''' -------------------------------------------------------------------------
<Serializable()> _
Public Class EntityCurrency
    Inherits MxBusinessObject

#Region "Fields"

    Private _entityID As Long
    Private _currencyCode As String
    Private _symbol As String
    Private _minorSymbol As String

#End Region

    ''' <summary>
    ''' Gets/sets database field EntityID.
    ''' </summary>
    Public Property EntityID() As Long
        Get
            Return _entityID
        End Get

        Set(ByVal value As Long)
            _entityID = value
            _items = Nothing
        End Set
    End Property

    ''' <summary>
    ''' Gets/sets database field CurrencyCode.
    ''' </summary>
    Public Property CurrencyCode() As String
        Get
            Return _currencyCode
        End Get

        Set(ByVal value As String)
            _currencyCode = value
            _items = Nothing
        End Set
    End Property

    ''' <summary>
    ''' Gets/sets database field Symbol.
    ''' </summary>
    Public Property Symbol() As String
        Get
            Return _symbol
        End Get

        Set(ByVal value As String)
            _symbol = value
            _items = Nothing
        End Set
    End Property

    ''' <summary>
    ''' Gets/sets database field MinorSymbol.
    ''' </summary>
    Public Property MinorSymbol() As String
        Get
            Return _minorSymbol
        End Get

        Set(ByVal value As String)
            _minorSymbol = value
            _items = Nothing
        End Set
    End Property

#Region "Construction"

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Assigns all four fields directly; the cache starts as Nothing, so nothing needs clearing.
    ''' </summary>
    Public Sub New(ByVal entityID As Long, ByVal currencyCode As String, ByVal symbol As String, ByVal minorSymbol As String)
        _entityID = entityID
        _currencyCode = currencyCode
        _symbol = symbol
        _minorSymbol = minorSymbol
    End Sub

    ''' <summary>
    ''' Reads the current row only. The three string columns are given Nothing, whereas the
    ''' dictionary constructor below gives them String.Empty.
    ''' </summary>
    Public Sub New(ByVal reader As IDataReader, Optional ByVal closeAfterRead As Boolean = True)
        _entityID = MxDataUtility.TryGetValueFromReader(Of Long)(reader, "EntityID", Long.MinValue)
        _currencyCode = MxDataUtility.TryGetValueFromReader(Of String)(reader, "CurrencyCode", Nothing)
        _symbol = MxDataUtility.TryGetValueFromReader(Of String)(reader, "Symbol", Nothing)
        _minorSymbol = MxDataUtility.TryGetValueFromReader(Of String)(reader, "MinorSymbol", Nothing)
        If closeAfterRead Then
            reader.Close()
        End If

    End Sub

    ''' <summary>
    ''' Looks up the same keys as the reader columns, giving Long.MinValue for EntityID and
    ''' String.Empty for each string field.
    ''' </summary>
    Public Sub New(ByVal dictionary As IDictionary)
        _entityID = MxDataUtility.TryGetValueFromDictionary(Of Long)(dictionary, "EntityID", Long.MinValue)
        _currencyCode = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "CurrencyCode", String.Empty)
        _symbol = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "Symbol", String.Empty)
        _minorSymbol = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "MinorSymbol", String.Empty)

    End Sub


    ''' <summary>
    ''' Initializes a new instance of the <see cref="EntityCurrency"/> class.
    ''' </summary>
    ''' <param name="source">The source.</param>
    Public Sub New(ByVal source As EntityCurrency)
        ' Copies through the properties, so the new record's cache is cleared and later rebuilt
        ' from its own fields rather than shared with the source.
        Me.EntityID = source.EntityID
        Me.CurrencyCode = source.CurrencyCode
        Me.Symbol = source.Symbol
        Me.MinorSymbol = source.MinorSymbol

    End Sub

#End Region

#Region "Overridden Items Property"

    Private _items As Dictionary(Of String, Object)

    <XmlIgnore()> _
    Public Overrides ReadOnly Property Items() As Dictionary(Of String, Object)
        Get
            ' Builds the four entries from the current field values, keyed by property name, on
            ' the first read after construction or after any setter.
            If _items Is Nothing Then
                _items = New Dictionary(Of String, Object)
                _items.Add("EntityID", _entityID)
                _items.Add("CurrencyCode", _currencyCode)
                _items.Add("Symbol", _symbol)
                _items.Add("MinorSymbol", _minorSymbol)
            End If

            Return _items
        End Get
    End Property

#End Region

#Region "Empty"

    Private Shared _empty As EntityCurrency

    ''' <summary>
    ''' Shared sentinel instance: Long.MinValue for EntityID and String.Empty for the three strings.
    ''' It is created once and then reused.
    ''' </summary>
    Public Shared ReadOnly Property Empty() As EntityCurrency
        Get
            If _empty Is Nothing Then
                _empty = New EntityCurrency
                With _empty
                    .EntityID = Long.MinValue
                    .CurrencyCode = String.Empty
                    .Symbol = String.Empty
                    .MinorSymbol = String.Empty
                End With
            End If

            Return _empty
        End Get
    End Property

#End Region

End Class


''' -------------------------------------------------------------------------
<Serializable()> _
Public Class EntityCurrencyList
    Inherits List(Of EntityCurrency)

#Region "Construction"

    ''' <summary>
    ''' Empty list; records are added by the caller.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Builds one EntityCurrency per remaining row in row order, then closes the reader if it is
    ''' still open.
    ''' </summary>
    Public Sub New(ByVal reader As IDataReader)
        MyBase.New()
        While reader.Read
            ' don't close the reader upon completion
            Me.Add(New EntityCurrency(reader, False))
        End While

        If Not reader.IsClosed Then
            reader.Close()
        End If

    End Sub
#End Region

#Region "ToBusinessObjectList"
    ''' <summary>
    ''' New list typed as MxBusinessObject, built from a snapshot array. The elements are shared
    ''' with this list; the list itself is not.
    ''' </summary>
    Public Function ToBusinessObjectList() As List(Of MxBusinessObject)
        Return New List(Of MxBusinessObject)(ToArray)
    End Function
#End Region

End Class


''' -------------------------------------------------------------------------
<Serializable()> _
Public Class EntityUser
    Inherits MxBusinessObject

#Region "Fields"

    ''' <summary>
    ''' DebuggerBrowsable Never hides these backing fields in debugger windows, so only the
    ''' properties show there.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
     Private _entityID As Long
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _userID As Long
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _isDefault As Boolean
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
     Private _isTemporary As Boolean

#End Region

    ''' <summary>
    ''' Gets/sets database field EntityID.
    ''' </summary>
    Public Property EntityID() As Long
        Get
            Return _entityID
        End Get

        Set(ByVal value As Long)
            _entityID = value
            _items = Nothing
        End Set
    End Property

    ''' <summary>
    ''' Gets/sets database field UserID.
    ''' </summary>
    Public Property UserID() As Long
        Get
            Return _userID
        End Get

        Set(ByVal value As Long)
            _userID = value
            _items = Nothing
        End Set
    End Property

    ''' <summary>
    ''' Gets/sets database field IsDefault.
    ''' </summary>
    Public Property IsDefault() As Boolean
        Get
            Return _isDefault
        End Get

        Set(ByVal value As Boolean)
            _isDefault = value
            _items = Nothing
        End Set
    End Property

    ''' <summary>
    ''' Gets/sets database field IsTemporary.
    ''' </summary>
    Public Property IsTemporary() As Boolean
        Get
            Return _isTemporary
        End Get

        Set(ByVal value As Boolean)
            _isTemporary = value
            _items = Nothing
        End Set
    End Property

#Region "Construction"

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Assigns the fields directly; the cache starts as Nothing.
    ''' </summary>
    Public Sub New(ByVal entityID As Long, ByVal userID As Long, ByVal isDefault As Boolean, ByVal isTemporary As Boolean)
        _entityID = entityID
        _userID = userID
        _isDefault = isDefault
        _isTemporary = isTemporary
    End Sub

    ''' <summary>
    ''' Reads the current row only. The two ids are given Long.MinValue, and both flags are given
    ''' False instead of a MinValue-style sentinel.
    ''' </summary>
    Public Sub New(ByVal reader As IDataReader, Optional ByVal closeAfterRead As Boolean = True)
        _entityID = MxDataUtility.TryGetValueFromReader(Of Long)(reader, "EntityID", Long.MinValue)
        _userID = MxDataUtility.TryGetValueFromReader(Of Long)(reader, "UserID", Long.MinValue)
        _isDefault = MxDataUtility.TryGetValueFromReader(Of Boolean)(reader, "IsDefault", False)
        _isTemporary = MxDataUtility.TryGetValueFromReader(Of Boolean)(reader, "IsTemporary", False)
        If closeAfterRead Then
            reader.Close()
        End If

    End Sub

    ''' <summary>
    ''' Looks up the same keys as the reader columns, with the same fallbacks as the reader
    ''' constructor, so both paths agree for this class.
    ''' </summary>
    Public Sub New(ByVal dictionary As IDictionary)
        _entityID = MxDataUtility.TryGetValueFromDictionary(Of Long)(dictionary, "EntityID", Long.MinValue)
        _userID = MxDataUtility.TryGetValueFromDictionary(Of Long)(dictionary, "UserID", Long.MinValue)
        _isDefault = MxDataUtility.TryGetValueFromDictionary(Of Boolean)(dictionary, "IsDefault", False)
        _isTemporary = MxDataUtility.TryGetValueFromDictionary(Of Boolean)(dictionary, "IsTemporary", False)

    End Sub

#End Region

#Region "Overridden Items Property"

    Private _items As Dictionary(Of String, Object)

    <XmlIgnore()> _
    Public Overrides ReadOnly Property Items() As Dictionary(Of String, Object)
        Get
            ' Builds the four entries keyed by property name; the flags are stored as boxed
            ' Booleans.
            If _items Is Nothing Then
                _items = New Dictionary(Of String, Object)
                _items.Add("EntityID", _entityID)
                _items.Add("UserID", _userID)
                _items.Add("IsDefault", _isDefault)
                _items.Add("IsTemporary", _isTemporary)
            End If

            Return _items
        End Get
    End Property

#End Region

#Region "Empty"

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private Shared _empty As EntityUser

    ''' <summary>
    ''' Shared sentinel instance: Long.MinValue for both ids and False for both flags. The flags in
    ''' Empty therefore match those of any record whose flags are False.
    ''' </summary>
    Public Shared ReadOnly Property Empty() As EntityUser
        Get
            If _empty Is Nothing Then
                _empty = New EntityUser
                With _empty
                    .EntityID = Long.MinValue
                    .UserID = Long.MinValue
                    .IsDefault = False
                    .IsTemporary = False
                End With
            End If

            Return _empty
        End Get
    End Property

#End Region

#Region "PropertyInformation"
    ''' <summary>
    ''' Builds a new collection on every call, holding the four properties in a fixed order:
    ''' EntityID, UserID, IsDefault, IsTemporary. CreateReader in EntityUserList passes this
    ''' collection to the reader it creates.
    ''' </summary>
    Public Shared Function PropertyInformation() As PropertyInfoCollection
        Dim pic As New PropertyInfoCollection
        Dim t As Type = GetType(EntityUser)
        ' GetProperty returns Nothing when no public property has the given name. Renaming one of
        ' these properties without updating its string leaves a Nothing entry in the collection
        ' instead of failing here.
        pic.Add(t.GetProperty("EntityID"))
        pic.Add(t.GetProperty("UserID"))
        pic.Add(t.GetProperty("IsDefault"))
        pic.Add(t.GetProperty("IsTemporary"))
        Return pic
    End Function
#End Region

End Class


''' -------------------------------------------------------------------------
<Serializable()> _
Public Class EntityUserList
    Inherits List(Of EntityUser)

#Region "Construction"

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Builds one EntityUser per remaining row, then closes the reader if it is still open; a
    ''' reader with no rows left gives an empty list.
    ''' </summary>
    Public Sub New(ByVal reader As IDataReader)
        MyBase.New()
        While reader.Read
            ' don't close the reader upon completion
            Me.Add(New EntityUser(reader, False))
        End While

        If Not reader.IsClosed Then
            reader.Close()
        End If

    End Sub
#End Region

#Region "ToBusinessObjectList"
    ''' <summary>
    ''' New list typed as MxBusinessObject, built from a snapshot array. The two lists share
    ''' elements but not membership.
    ''' </summary>
    Public Function ToBusinessObjectList() As List(Of MxBusinessObject)
        Return New List(Of MxBusinessObject)(ToArray)
    End Function
#End Region

#Region "CreateReader"
    ''' <summary>
    ''' Each call creates a new reader over this same list, using the property set from
    ''' EntityUser.PropertyInformation.
    ''' </summary>
    Public Function CreateReader() As MxBusinessObjectDataReader(Of EntityUser)
        Return New MxBusinessObjectDataReader(Of EntityUser)(Me, EntityUser.PropertyInformation)
    End Function
#End Region

End Class


''' -------------------------------------------------------------------------
<Serializable()> _
Public Class EntityZone
    Inherits MxBusinessObject

#Region "Fields"

    Private _entityID As Long
    Private _entity As String
    Private _zoneID As Integer

#End Region

    ''' <summary>
    ''' Gets/sets database field EntityID.
    ''' </summary>
    Public Property EntityID() As Long
        Get
            Return _entityID
        End Get

        Set(ByVal value As Long)
            _entityID = value
            _items = Nothing
        End Set
    End Property

    ''' <summary>
    ''' Gets/sets database field Entity.
    ''' </summary>
    Public Property Entity() As String
        Get
            Return _entity
        End Get

        Set(ByVal value As String)
            _entity = value
            _items = Nothing
        End Set
    End Property

    ''' <summary>
    ''' Gets/sets database field ZoneID.
    ''' </summary>
    Public Property ZoneID() As Integer
        Get
            Return _zoneID
        End Get

        Set(ByVal value As Integer)
            _zoneID = value
            _items = Nothing
        End Set
    End Property

#Region "Construction"

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Assigns the three fields directly; the cache starts as Nothing.
    ''' </summary>
    Public Sub New(ByVal entityID As Long, ByVal entity As String, ByVal zoneID As Integer)
        _entityID = entityID
        _entity = entity
        _zoneID = zoneID
    End Sub

    ''' <summary>
    ''' Reads the current row only. EntityID is given Long.MinValue, Entity Nothing and ZoneID
    ''' Integer.MinValue.
    ''' </summary>
    Public Sub New(ByVal reader As IDataReader, Optional ByVal closeAfterRead As Boolean = True)
        _entityID = MxDataUtility.TryGetValueFromReader(Of Long)(reader, "EntityID", Long.MinValue)
        _entity = MxDataUtility.TryGetValueFromReader(Of String)(reader, "Entity", Nothing)
        _zoneID = MxDataUtility.TryGetValueFromReader(Of Integer)(reader, "ZoneID", Integer.MinValue)
        If closeAfterRead Then
            reader.Close()
        End If

    End Sub

    ''' <summary>
    ''' Uses the same keys as the reader constructor, but Entity is given String.Empty instead of
    ''' Nothing, so the sentinel for the name differs between the two paths.
    ''' </summary>
    Public Sub New(ByVal dictionary As IDictionary)
        _entityID = MxDataUtility.TryGetValueFromDictionary(Of Long)(dictionary, "EntityID", Long.MinValue)
        _entity = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "Entity", String.Empty)
        _zoneID = MxDataUtility.TryGetValueFromDictionary(Of Integer)(dictionary, "ZoneID", Integer.MinValue)

    End Sub

#End Region

#Region "Overridden Items Property"

    Private _items As Dictionary(Of String, Object)

    <XmlIgnore()> _
    Public Overrides ReadOnly Property Items() As Dictionary(Of String, Object)
        Get
            ' Builds the three entries keyed by property name on the first read after construction
            ' or after any setter.
            If _items Is Nothing Then
                _items = New Dictionary(Of String, Object)
                _items.Add("EntityID", _entityID)
                _items.Add("Entity", _entity)
                _items.Add("ZoneID", _zoneID)
            End If

            Return _items
        End Get
    End Property

#End Region

#Region "Empty"

    Private Shared _empty As EntityZone

    ''' <summary>
    ''' Shared sentinel instance built once: Long.MinValue, String.Empty and Integer.MinValue.
    ''' Changes made to it are seen by all callers.
    ''' </summary>
    Public Shared ReadOnly Property Empty() As EntityZone
        Get
            If _empty Is Nothing Then
                _empty = New EntityZone
                With _empty
                    .EntityID = Long.MinValue
                    .Entity = String.Empty
                    .ZoneID = Integer.MinValue
                End With
            End If

            Return _empty
        End Get
    End Property

#End Region

End Class


''' -------------------------------------------------------------------------
<Serializable()> _
Public Class EntityZoneList
    Inherits List(Of EntityZone)

#Region "Construction"

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Builds one EntityZone per remaining row in row order, then closes the reader if it is still
    ''' open.
    ''' </summary>
    Public Sub New(ByVal reader As IDataReader)
        MyBase.New()
        While reader.Read
            ' don't close the reader upon completion
            Me.Add(New EntityZone(reader, False))
        End While

        If Not reader.IsClosed Then
            reader.Close()
        End If

    End Sub
#End Region

#Region "ToBusinessObjectList"
    ''' <summary>
    ''' New list typed as MxBusinessObject, built from a snapshot array. The elements are shared
    ''' with this list; adds and removes on one list do not affect the other.
    ''' </summary>
    Public Function ToBusinessObjectList() As List(Of MxBusinessObject)
        Return New List(Of MxBusinessObject)(ToArray)
    End Function
#End Region

End Class
