' Models one register float movement as seventeen typed fields, together with a list of movements
' and a record that pairs that list with a summary list. A movement can be built from explicit
' values, a data reader's current row or a keyed dictionary. The fallback values (MinValue, False,
' DATETIME_NULL, the type default) are the same ones the shared Empty instance carries. Every
' setter clears the cached Items dictionary so that it is rebuilt from the fields on the next
' read. RegisterFloatMovementList reads a reader row by row, and RegisterFloatMovementRecord
' exposes its two list references by name through Items.
Imports System
Imports System.Data

Imports System.Xml.Serialization

Imports RENVATEC.Utilities

''' <summary>
''' Represents a register float movement
''' </summary>
<Serializable()> _
Public Class RegisterFloatMovement
    Inherits MxBusinessObject

#Region   " Properties "

    ''' <summary>
    ''' Like every setter in this class, this clears _items so Items is rebuilt. A new property must
    ''' do the same and must also be added to Items, to both data constructors and to Empty, or
    ''' those will disagree.
    ''' </summary>
    Public Property RegisterFloatMovementID() As Int32
        Get
            Return _registerFloatMovementID
        End Get
        Set(ByVal value As Int32)
            _registerFloatMovementID = value
            _items = Nothing
        End Set
    End Property
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _registerFloatMovementID As Int32

    ''' <summary>
    ''' EntityID is Int32, while ManagerID, TeamMemberID and ReferenceID below are Int64. The reader
    ''' and dictionary constructors read each one with the matching generic type, so changing a
    ''' property's type means changing those calls as well.
    ''' </summary>
    Public Property EntityID() As Int32
        Get
            Return _entityID
        End Get
        Set(ByVal value As Int32)
            _entityID = value
            _items = Nothing
        End Set
    End Property
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _entityID As Int32

    ''' <summary>
    ''' This is Int16, so its fallback in the data constructors and in Empty is Int16.MinValue
    ''' rather than Int32.MinValue.
    ''' </summary>
    Public Property RegisterFloatMovementTypeID() As Int16
        Get
            Return _registerFloatMovementTypeID
        End Get
        Set(ByVal value As Int16)
            _registerFloatMovementTypeID = value
            _items = Nothing
        End Set
    End Property
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _registerFloatMovementTypeID As Int16

    ''' <summary>
    ''' StoreTimeStamp and CalendarDay both use MxConstants.DATETIME_NULL as their no-value marker
    ''' in the data constructors and in Empty.
    ''' </summary>
    Public Property StoreTimeStamp() As DateTime
        Get
            Return _storeTimeStamp
        End Get
        Set(ByVal value As DateTime)
            _storeTimeStamp = value
            _items = Nothing
        End Set
    End Property
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _storeTimeStamp As DateTime

    Public Property CalendarDay() As DateTime
        Get
            Return _calendarDay
        End Get
        Set(ByVal value As DateTime)
            _calendarDay = value
            _items = Nothing
        End Set
    End Property
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _calendarDay As DateTime

    Public Property FloatNumber() As Int32
        Get
            Return _floatNumber
        End Get
        Set(ByVal value As Int32)
            _floatNumber = value
            _items = Nothing
        End Set
    End Property
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _floatNumber As Int32

    ''' <summary>
    ''' Amount, ExpectedAmount, Variance and the two running totals all use Decimal.MinValue as
    ''' their fallback. A value equal to it marks an unset amount, not a real one.
    ''' </summary>
    Public Property Amount() As Decimal
        Get
            Return _amount
        End Get
        Set(ByVal value As Decimal)
            _amount = value
            _items = Nothing
        End Set
    End Property
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _amount As Decimal

    Public Property ExpectedAmount() As Decimal
        Get
            Return _expectedAmount
        End Get
        Set(ByVal value As Decimal)
            _expectedAmount = value
            _items = Nothing
        End Set
    End Property
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _expectedAmount As Decimal

    ''' <summary>
    ''' Stored exactly as supplied; nothing in this class derives it from Amount and ExpectedAmount.
    ''' </summary>
    Public Property Variance() As Decimal
        Get
            Return _variance
        End Get
        Set(ByVal value As Decimal)
            _variance = value
            _items = Nothing
        End Set
    End Property
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _variance As Decimal

    ''' <summary>
    ''' Stored as supplied, like Variance; neither running total is recomputed when Amount changes.
    ''' </summary>
    Public Property RunningTotal() As Decimal
        Get
            Return _runningTotal
        End Get
        Set(ByVal value As Decimal)
            _runningTotal = value
            _items = Nothing
        End Set
    End Property
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _runningTotal As Decimal

    Public Property RunningTotalAllRegisterFloats() As Decimal
        Get
            Return _runningTotalAllRegisterFloats
        End Get
        Set(ByVal value As Decimal)
            _runningTotalAllRegisterFloats = value
            _items = Nothing
        End Set
    End Property
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _runningTotalAllRegisterFloats As Decimal

    Public Property ManagerID() As Int64
        Get
            Return _managerID
        End Get
        Set(ByVal value As Int64)
            _managerID = value
            _items = Nothing
        End Set
    End Property
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _managerID As Int64

    Public Property TeamMemberID() As Int64
        Get
            Return _teamMemberID
        End Get
        Set(ByVal value As Int64)
            _teamMemberID = value
            _items = Nothing
        End Set
    End Property
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _teamMemberID As Int64

    Public Property ReferenceID() As Int64
        Get
            Return _referenceID
        End Get
        Set(ByVal value As Int64)
            _referenceID = value
            _items = Nothing
        End Set
    End Property
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _referenceID As Int64

    ''' <summary>
    ''' Falls back to False in the data constructors and in Empty, so a missing value cannot be told
    ''' apart from a real False.
    ''' </summary>
    Public Property IsCurrentValue() As Boolean
        Get
            Return _isCurrentValue
        End Get
        Set(ByVal value As Boolean)
            _isCurrentValue = value
            _items = Nothing
        End Set
    End Property
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _isCurrentValue As Boolean

    Public Property RegisterFloatMovementSummaryID() As Int64
        Get
            Return _registerFloatMovementSummaryID
        End Get
        Set(ByVal value As Int64)
            _registerFloatMovementSummaryID = value
            _items = Nothing
        End Set
    End Property
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _registerFloatMovementSummaryID As Int64

    ''' <summary>
    ''' The data constructors and Empty fall back to Nothing, which for the Guid structure means its
    ''' default value.
    ''' </summary>
    Public Property SyncId() As Guid
        Get
            Return _syncId
        End Get
        Set(ByVal value As Guid)
            _syncId = value
            _items = Nothing
        End Set
    End Property
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _syncId As Guid

#End Region

#Region   " Constructors "

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Assigns all seventeen fields directly in declaration order, since _items is still Nothing
    ''' and there is no cache to clear. Several Decimal and Int64 parameters sit next to each other,
    ''' so swapping two of them in a call compiles without error.
    ''' </summary>
    Public Sub New(ByVal registerFloatMovementID As Int32, ByVal entityID As Int32, ByVal registerFloatMovementTypeID As Int16, _
                   ByVal storeTimeStamp As DateTime, ByVal calendarDay As DateTime, ByVal floatNumber As Int32, ByVal amount As Decimal, _
                   ByVal expectedAmount As Decimal, ByVal variance As Decimal, ByVal runningTotal As Decimal, ByVal runningTotalAllRegisterFloats As Decimal, _
                   ByVal managerID As Int64, ByVal teamMemberID As Int64, ByVal referenceID As Int64, ByVal isCurrentValue As Boolean, _
                   ByVal registerFloatMovementSummaryID As Int64, ByVal syncId As Guid)
        _registerFloatMovementID = registerFloatMovementID
        _entityID = entityID
        _registerFloatMovementTypeID = registerFloatMovementTypeID
        _storeTimeStamp = storeTimeStamp
        _calendarDay = calendarDay
        _floatNumber = floatNumber
        _amount = amount
        _expectedAmount = expectedAmount
        _variance = variance
        _runningTotal = runningTotal
        _runningTotalAllRegisterFloats = runningTotalAllRegisterFloats
        _managerID = managerID
        _teamMemberID = teamMemberID
        _referenceID = referenceID
        _isCurrentValue = isCurrentValue
        _registerFloatMovementSummaryID = registerFloatMovementSummaryID
        _syncId = syncId
    End Sub

    ''' <summary>
    ''' Reads the reader's current row without calling Read, so the reader must already be
    ''' positioned. closeAfterRead defaults to True and closes the reader after this one row.
    ''' RegisterFloatMovementList passes False so it can keep reading.
    ''' </summary>
    Public Sub New(ByVal reader As System.Data.IDataReader, Optional ByVal closeAfterRead As Boolean = True)
        _registerFloatMovementID = MxDataUtility.TryGetValueFromReader(Of Int32)(reader, "RegisterFloatMovementID", Int32.MinValue)
        _entityID = MxDataUtility.TryGetValueFromReader(Of Int32)(reader, "EntityID", Int32.MinValue)
        _registerFloatMovementTypeID = MxDataUtility.TryGetValueFromReader(Of Int16)(reader, "RegisterFloatMovementTypeID", Int16.MinValue)
        _storeTimeStamp = MxDataUtility.TryGetValueFromReader(Of DateTime)(reader, "StoreTimeStamp", MxConstants.DATETIME_NULL)
        _calendarDay = MxDataUtility.TryGetValueFromReader(Of DateTime)(reader, "CalendarDay", MxConstants.DATETIME_NULL)
        _floatNumber = MxDataUtility.TryGetValueFromReader(Of Int32)(reader, "FloatNumber", Int32.MinValue)
        _amount = MxDataUtility.TryGetValueFromReader(Of Decimal)(reader, "Amount", Decimal.MinValue)
        _expectedAmount = MxDataUtility.TryGetValueFromReader(Of Decimal)(reader, "ExpectedAmount", Decimal.MinValue)
        _variance = MxDataUtility.TryGetValueFromReader(Of Decimal)(reader, "Variance", Decimal.MinValue)
        _runningTotal = MxDataUtility.TryGetValueFromReader(Of Decimal)(reader, "RunningTotal", Decimal.MinValue)
        _runningTotalAllRegisterFloats = MxDataUtility.TryGetValueFromReader(Of Decimal)(reader, "RunningTotalAllRegisterFloats", Decimal.MinValue)
        _managerID = MxDataUtility.TryGetValueFromReader(Of Int64)(reader, "ManagerID", Int64.MinValue)
        _teamMemberID = MxDataUtility.TryGetValueFromReader(Of Int64)(reader, "TeamMemberID", Int64.MinValue)
        _referenceID = MxDataUtility.TryGetValueFromReader(Of Int64)(reader, "ReferenceID", Int64.MinValue)
        _isCurrentValue = MxDataUtility.TryGetValueFromReader(Of Boolean)(reader, "IsCurrentValue", False)
        _registerFloatMovementSummaryID = MxDataUtility.TryGetValueFromReader(Of Int64)(reader, "RegisterFloatMovementSummaryID", Int64.MinValue)
        _syncId = MxDataUtility.TryGetValueFromReader(Of Guid)(reader, "SyncId", Nothing)
        If closeAfterRead Then reader.Close()
    End Sub

    ''' <summary>
    ''' Uses the same key names that Items produces, so a dictionary taken from Items can be passed
    ''' back in to rebuild a movement. Its fallbacks match the reader constructor field for field.
    ''' </summary>
    Public Sub New(ByVal dictionary As System.Collections.IDictionary)
        _registerFloatMovementID = MxDataUtility.TryGetValueFromDictionary(Of Int32)(dictionary, "RegisterFloatMovementID", Int32.MinValue)
        _entityID = MxDataUtility.TryGetValueFromDictionary(Of Int32)(dictionary, "EntityID", Int32.MinValue)
        _registerFloatMovementTypeID = MxDataUtility.TryGetValueFromDictionary(Of Int16)(dictionary, "RegisterFloatMovementTypeID", Int16.MinValue)
        _storeTimeStamp = MxDataUtility.TryGetValueFromDictionary(Of DateTime)(dictionary, "StoreTimeStamp", MxConstants.DATETIME_NULL)
        _calendarDay = MxDataUtility.TryGetValueFromDictionary(Of DateTime)(dictionary, "CalendarDay", MxConstants.DATETIME_NULL)
        _floatNumber = MxDataUtility.TryGetValueFromDictionary(Of Int32)(dictionary, "FloatNumber", Int32.MinValue)
        _amount = MxDataUtility.TryGetValueFromDictionary(Of Decimal)(dictionary, "Amount", Decimal.MinValue)
        _expectedAmount = MxDataUtility.TryGetValueFromDictionary(Of Decimal)(dictionary, "ExpectedAmount", Decimal.MinValue)
        _variance = MxDataUtility.TryGetValueFromDictionary(Of Decimal)(dictionary, "Variance", Decimal.MinValue)
        _runningTotal = MxDataUtility.TryGetValueFromDictionary(Of Decimal)(dictionary, "RunningTotal", Decimal.MinValue)
        _runningTotalAllRegisterFloats = MxDataUtility.TryGetValueFromDictionary(Of Decimal)(dictionary, "RunningTotalAllRegisterFloats", Decimal.MinValue)
        _managerID = MxDataUtility.TryGetValueFromDictionary(Of Int64)(dictionary, "ManagerID", Int64.MinValue)
        _teamMemberID = MxDataUtility.TryGetValueFromDictionary(Of Int64)(dictionary, "TeamMemberID", Int64.MinValue)
        _referenceID = MxDataUtility.TryGetValueFromDictionary(Of Int64)(dictionary, "ReferenceID", Int64.MinValue)
        _isCurrentValue = MxDataUtility.TryGetValueFromDictionary(Of Boolean)(dictionary, "IsCurrentValue", False)
        _registerFloatMovementSummaryID = MxDataUtility.TryGetValueFromDictionary(Of Int64)(dictionary, "RegisterFloatMovementSummaryID", Int64.MinValue)
        _syncId = MxDataUtility.TryGetValueFromDictionary(Of Guid)(dictionary, "SyncId", Nothing)
    End Sub

#End Region

#Region   " Properties "

    ''' <summary>
    ''' Built lazily on first read with one entry per field, keyed by the same names the
    ''' constructors read, and cached until a setter clears it. The values are boxed copies, so a
    ''' dictionary obtained earlier does not change when a property is set afterwards.
    ''' Dictionary.Add throws on a repeated key, so every name added here must be unique.
    ''' </summary>
    <XmlIgnore()> _
    Public Overrides ReadOnly Property Items() As System.Collections.Generic.Dictionary(Of String, Object)
        Get
            If _items Is Nothing Then
                _items = New Dictionary(Of String, Object)
                _items.Add("RegisterFloatMovementID", _registerFloatMovementID)
                _items.Add("EntityID", _entityID)
                _items.Add("RegisterFloatMovementTypeID", _registerFloatMovementTypeID)
                _items.Add("StoreTimeStamp", _storeTimeStamp)
                _items.Add("CalendarDay", _calendarDay)
                _items.Add("FloatNumber", _floatNumber)
                _items.Add("Amount", _amount)
                _items.Add("ExpectedAmount", _expectedAmount)
                _items.Add("Variance", _variance)
                _items.Add("RunningTotal", _runningTotal)
                _items.Add("RunningTotalAllRegisterFloats", _runningTotalAllRegisterFloats)
                _items.Add("ManagerID", _managerID)
                _items.Add("TeamMemberID", _teamMemberID)
                _items.Add("ReferenceID", _referenceID)
                _items.Add("IsCurrentValue", _isCurrentValue)
                _items.Add("RegisterFloatMovementSummaryID", _registerFloatMovementSummaryID)
                _items.Add("SyncId", _syncId)
            End If
            Return _items
        End Get
    End Property
    Private _items As Dictionary(Of String, Object)

    ''' <summary>
    ''' One shared instance, created on the first call and returned every time after that. Its
    ''' setters stay public, so a change made through it affects every later caller. Its values
    ''' equal the data constructors' fallbacks, so a field holding one of them can be read as unset.
    ''' </summary>
    Public Shared ReadOnly Property Empty() As RegisterFloatMovement
        Get
            If _empty Is Nothing Then
                _empty = New RegisterFloatMovement()
                With _empty
                    .RegisterFloatMovementID = Int32.MinValue
                    .EntityID = Int32.MinValue
                    .RegisterFloatMovementTypeID = Int16.MinValue
                    .StoreTimeStamp = MxConstants.DATETIME_NULL
                    .CalendarDay = MxConstants.DATETIME_NULL
                    .FloatNumber = Int32.MinValue
                    .Amount = Decimal.MinValue
                    .ExpectedAmount = Decimal.MinValue
                    .Variance = Decimal.MinValue
                    .RunningTotal = Decimal.MinValue
                    .RunningTotalAllRegisterFloats = Decimal.MinValue
                    .ManagerID = Int64.MinValue
                    .TeamMemberID = Int64.MinValue
                    .ReferenceID = Int64.MinValue
                    .IsCurrentValue = False
                    .RegisterFloatMovementSummaryID = Int64.MinValue
                    .SyncId = Nothing
                End With
            End If
            Return _empty
        End Get
    End Property
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private Shared _empty As RegisterFloatMovement

#End Region

End Class

''' <summary>
''' Represents a list of RegisterFloatMovement objects.
''' </summary>
<Serializable()> _
Public Class RegisterFloatMovementList
    Inherits System.Collections.Generic.List(Of RegisterFloatMovement)

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Creates each movement with closeAfterRead False so the reader stays open, then closes the
    ''' reader once the rows run out, unless it is already closed. No rows yields an empty list.
    ''' </summary>
    Public Sub New(ByVal reader As System.Data.IDataReader)
        Do While reader.Read()
            Me.Add(New RegisterFloatMovement(reader, False))
        Loop
        If Not reader.IsClosed Then reader.Close()
    End Sub

    ''' <summary>
    ''' Returns a new list typed for the base class that holds the same movement references. Adding
    ''' to or removing from it leaves this list unchanged.
    ''' </summary>
    Public Function ToBusinessObjectList() As System.Collections.Generic.List(Of MxBusinessObject)
        Return New System.Collections.Generic.List(Of MxBusinessObject)(Me.ToArray())
    End Function

End Class

''' <summary>
''' Represents a RegisterFloatMovementRecord object consisting of a RegisterFloatMovementList and a RegisterFloatMovementSummaryList.
''' </summary>
<Serializable()> _
Public Class RegisterFloatMovementRecord
    Inherits MxBusinessObject

#Region   " Properties "

    ''' <summary>
    ''' The list is held by reference. Adding or removing movements does not clear _items, but Items
    ''' points at the same list, so those changes show there anyway. Only replacing the whole list
    ''' through this setter resets the cache.
    ''' </summary>
    Public Property Movements() As RegisterFloatMovementList
        Get
            Return _movements
        End Get
        Set(ByVal value As RegisterFloatMovementList)
            _movements = value
            _items = Nothing
        End Set
    End Property
    Private _movements As RegisterFloatMovementList

    ''' <summary>
    ''' Follows the same reference rules as Movements.
    ''' </summary>
    Public Property Summary() As RegisterFloatMovementSummaryList
        Get
            Return _summary
        End Get
        Set(ByVal value As RegisterFloatMovementSummaryList)
            _summary = value
            _items = Nothing
        End Set
    End Property
    Private _summary As RegisterFloatMovementSummaryList

#End Region

#Region   " Constructors "

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Keeps the lists that are passed in, not copies, so the caller's later changes to them show
    ''' through this record. Either list may be Nothing.
    ''' </summary>
    Public Sub New(ByVal movements As RegisterFloatMovementList, ByVal summary As RegisterFloatMovementSummaryList)
        _movements = movements
        _summary = summary
    End Sub

    ''' <summary>
    ''' Expects list objects under the keys Movements and Summary, the same keys Items produces.
    ''' Either property falls back to Nothing, so callers must check before iterating.
    ''' </summary>
    Public Sub New(ByVal dictionary As System.Collections.IDictionary)
        _movements = MxDataUtility.TryGetValueFromDictionary(Of RegisterFloatMovementList)(dictionary, "Movements", Nothing)
        _summary = MxDataUtility.TryGetValueFromDictionary(Of RegisterFloatMovementSummaryList)(dictionary, "Summary", Nothing)
    End Sub

#End Region

#Region   " Properties "

    ''' <summary>
    ''' Its two entries reference the same list objects as the fields, so the dictionary goes stale
    ''' only when a list is replaced, and the setters clear it when that happens.
    ''' </summary>
    <XmlIgnore()> _
    Public Overrides ReadOnly Property Items() As System.Collections.Generic.Dictionary(Of String, Object)
        Get
            If _items Is Nothing Then
                _items = New Dictionary(Of String, Object)
                _items.Add("Movements", _movements)
                _items.Add("Summary", _summary)
            End If
            Return _items
        End Get
    End Property
    Private _items As Dictionary(Of String, Object)

    ''' <summary>
    ''' Shared instance whose two lists are both Nothing; assigning them in the With block also
    ''' clears its _items. As with the other Empty properties, a change made through its setters
    ''' reaches every caller.
    ''' </summary>
    Public Shared ReadOnly Property Empty() As RegisterFloatMovementRecord
        Get
            If _empty Is Nothing Then
                _empty = New RegisterFloatMovementRecord
                With _empty
                    .Movements = Nothing
                    .Summary = Nothing
                End With
            End If
            Return _empty
        End Get
    End Property
    Private Shared _empty As RegisterFloatMovementRecord

#End Region

End Class
