' Holds one float movement summary record (decimal money columns plus an entity, a trading day and
' a sync identifier) and a list type that loads many such records from one data reader. Instances
' come from a field-wise constructor, a data-reader constructor or a dictionary constructor, and
' the last two look up the same column names. Every property setter drops the cached Items
' dictionary, so Items reflects the current fields the next time it is read. Empty supplies one
' shared instance whose fields hold the same fallback values that the reader and dictionary
' constructors pass to MxDataUtility.
Option Explicit On
Option Strict On

Imports System
Imports System.Xml.Serialization
Imports Brinofen.Common.Exceptions
Imports Brinofen.Common.Utilities
Imports Brinofen.CommonIO.Utilities
Imports RENVATEC.Utilities

''' <summary>
''' Each field is private and exposed through a property whose setter also clears _items. A new
''' field needs the same setter pattern, an entry in Items, an entry in Empty and a lookup in both
''' loading constructors, or the dictionary view and the sentinel instance fall out of step with the
''' fields.
''' </summary>
<Serializable()> Public Class FloatMovementSummary
	Inherits MxBusinessObject

#Region " Constructors "
	''' <summary>
	''' Leaves every field at its .NET type default rather than at the MinValue sentinels used by
	''' Empty and the loading constructors, so a New instance and Empty do not match field for
	''' field.
	''' </summary>
	Public Sub New()
	End Sub

	''' <summary>
	''' Assigns the backing fields directly rather than through the properties. That is harmless
	''' because _items is still Nothing here, so Items is built from these values on its first read.
	''' </summary>
	Public Sub New(ByVal floatMovementSummaryID As Long, ByVal entityID As Integer, ByVal tradingDay As Date, ByVal lastClosing As Decimal, ByVal tillTopup As Decimal, ByVal tillSkim As Decimal, ByVal notesBanking As Decimal, ByVal changeReceived As Decimal, ByVal otherAdjustment As Decimal, ByVal expectedCount As Decimal, ByVal actualCount As Decimal, ByVal syncId As Guid)
		_floatMovementSummaryID = floatMovementSummaryID
		_entityID = entityID
		_tradingDay = tradingDay
		_lastClosing = lastClosing
		_tillTopup = tillTopup
		_tillSkim = tillSkim
		_notesBanking = notesBanking
		_changeReceived = changeReceived
		_otherAdjustment = otherAdjustment
		_expectedCount = expectedCount
		_actualCount = actualCount
		_syncId = syncId
	End Sub

	''' <summary>
	''' Reads the current row of a reader the caller has already positioned, because this
	''' constructor never calls Read itself. Each lookup passes a fallback as its third argument
	''' (Long.MinValue, Integer.MinValue, Decimal.MinValue or MxConstants.DATETIME_NULL), and these
	''' are the same values Empty holds, so a loaded field can be compared with Empty's to recognise
	''' the fallback.
	''' </summary>
	Public Sub New(ByVal reader As IDataReader, Optional ByVal closeAfterRead As Boolean = True)
		_floatMovementSummaryID = MxDataUtility.TryGetValueFromReader(Of Long)(reader, "FloatMovementSummaryID", Long.MinValue)
		_entityID = MxDataUtility.TryGetValueFromReader(Of Integer)(reader, "EntityID", Integer.MinValue)
		_tradingDay = MxDataUtility.TryGetValueFromReader(Of Date)(reader, "TradingDay", MxConstants.DATETIME_NULL)
		_lastClosing = MxDataUtility.TryGetValueFromReader(Of Decimal)(reader, "LastClosing", Decimal.MinValue)
		_tillTopup = MxDataUtility.TryGetValueFromReader(Of Decimal)(reader, "TillTopup", Decimal.MinValue)
		_tillSkim = MxDataUtility.TryGetValueFromReader(Of Decimal)(reader, "TillSkim", Decimal.MinValue)
		_notesBanking = MxDataUtility.TryGetValueFromReader(Of Decimal)(reader, "NotesBanking", Decimal.MinValue)
		_changeReceived = MxDataUtility.TryGetValueFromReader(Of Decimal)(reader, "ChangeReceived", Decimal.MinValue)
		_otherAdjustment = MxDataUtility.TryGetValueFromReader(Of Decimal)(reader, "OtherAdjustment", Decimal.MinValue)
		_expectedCount = MxDataUtility.TryGetValueFromReader(Of Decimal)(reader, "ExpectedCount", Decimal.MinValue)
		_actualCount = MxDataUtility.TryGetValueFromReader(Of Decimal)(reader, "ActualCount", Decimal.MinValue)
		_syncId = MxDataUtility.TryGetValueFromReader(Of Guid)(reader, "SyncId", Nothing)
		' Closing defaults to True, which suits single-row loads. FloatMovementSummaryList passes
		' False because closing here would end its Read loop after the first row.
		If closeAfterRead Then reader.Close()
	End Sub

	''' <summary>
	''' Uses the same key names that Items produces, so the dictionary from one instance's Items can
	''' be passed here. Its fallbacks mirror those of the reader constructor.
	''' </summary>
	Public Sub New(ByVal dictionary As IDictionary)
		_floatMovementSummaryID = MxDataUtility.TryGetValueFromDictionary(Of Long)(dictionary, "FloatMovementSummaryID", Long.MinValue)
		_entityID = MxDataUtility.TryGetValueFromDictionary(Of Integer)(dictionary, "EntityID", Integer.MinValue)
		_tradingDay = MxDataUtility.TryGetValueFromDictionary(Of Date)(dictionary, "TradingDay", MxConstants.DATETIME_NULL)
		_lastClosing = MxDataUtility.TryGetValueFromDictionary(Of Decimal)(dictionary, "LastClosing", Decimal.MinValue)
		_tillTopup = MxDataUtility.TryGetValueFromDictionary(Of Decimal)(dictionary, "TillTopup", Decimal.MinValue)
		_tillSkim = MxDataUtility.TryGetValueFromDictionary(Of Decimal)(dictionary, "TillSkim", Decimal.MinValue)
		_notesBanking = MxDataUtility.TryGetValueFromDictionary(Of Decimal)(dictionary, "NotesBanking", Decimal.MinValue)
		_changeReceived = MxDataUtility.TryGetValueFromDictionary(Of Decimal)(dictionary, "ChangeReceived", Decimal.MinValue)
		_otherAdjustment = MxDataUtility.TryGetValueFromDictionary(Of Decimal)(dictionary, "OtherAdjustment", Decimal.MinValue)
		_expectedCount = MxDataUtility.TryGetValueFromDictionary(Of Decimal)(dictionary, "ExpectedCount", Decimal.MinValue)
		_actualCount = MxDataUtility.TryGetValueFromDictionary(Of Decimal)(dictionary, "ActualCount", Decimal.MinValue)
		_syncId = MxDataUtility.TryGetValueFromDictionary(Of Guid)(dictionary, "SyncId", Nothing)
	End Sub
#End Region

#Region " Public Properties "
	<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
	Private _floatMovementSummaryID As Long
	Public Property FloatMovementSummaryID() As Long
		Get
			Return _floatMovementSummaryID
		End Get
		Set(ByVal value As Long)
			_floatMovementSummaryID = value
			' Clearing the cache on each set forces Items to rebuild. For example, after EntityID
			' is set to 7 the next Items read creates a new dictionary whose "EntityID" entry is
			' 7; without this line it would keep returning the old value.
			_items = Nothing
		End Set
	End Property

	<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
	Private _entityID As Integer
	Public Property EntityID() As Integer
		Get
			Return _entityID
		End Get
		Set(ByVal value As Integer)
			_entityID = value
			_items = Nothing
		End Set
	End Property

	<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
	Private _tradingDay As Date
	Public Property TradingDay() As Date
		Get
			Return _tradingDay
		End Get
		Set(ByVal value As Date)
			_tradingDay = value
			_items = Nothing
		End Set
	End Property

	<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
	Private _lastClosing As Decimal
	Public Property LastClosing() As Decimal
		Get
			Return _lastClosing
		End Get
		Set(ByVal value As Decimal)
			_lastClosing = value
			_items = Nothing
		End Set
	End Property

	<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
	Private _tillTopup As Decimal
	Public Property TillTopup() As Decimal
		Get
			Return _tillTopup
		End Get
		Set(ByVal value As Decimal)
			_tillTopup = value
			_items = Nothing
		End Set
	End Property

	<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
	Private _tillSkim As Decimal
	Public Property TillSkim() As Decimal
		Get
			Return _tillSkim
		End Get
		Set(ByVal value As Decimal)
			_tillSkim = value
			_items = Nothing
		End Set
	End Property

	<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
	Private _notesBanking As Decimal
	Public Property NotesBanking() As Decimal
		Get
			Return _notesBanking
		End Get
		Set(ByVal value As Decimal)
			_notesBanking = value
			_items = Nothing
		End Set
	End Property

	<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
	Private _changeReceived As Decimal
	Public Property ChangeReceived() As Decimal
		Get
			Return _changeReceived
		End Get
		Set(ByVal value As Decimal)
			_changeReceived = value
			_items = Nothing
		End Set
	End Property

	<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
	Private _otherAdjustment As Decimal
	Public Property OtherAdjustment() As Decimal
		Get
			Return _otherAdjustment
		End Get
		Set(ByVal value As Decimal)
			_otherAdjustment = value
			_items = Nothing
		End Set
	End Property

	<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
	Private _expectedCount As Decimal
	Public Property ExpectedCount() As Decimal
		Get
			Return _expectedCount
		End Get
		Set(ByVal value As Decimal)
			_expectedCount = value
			_items = Nothing
		End Set
	End Property

	<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
	Private _actualCount As Decimal
	Public Property ActualCount() As Decimal
		Get
			Return _actualCount
		End Get
		Set(ByVal value As Decimal)
			_actualCount = value
			_items = Nothing
		End Set
	End Property

	<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
	Private _syncId As Guid
	Public Property SyncId() As Guid
		Get
			Return _syncId
		End Get
		Set(ByVal value As Guid)
			_syncId = value
			_items = Nothing
		End Set
	End Property

#End Region

#Region " Items "
	''' <summary>
	''' Lazily built name-to-value snapshot of the fields; Nothing means it must be rebuilt on the
	''' next read.
	''' </summary>
	Private _items As Dictionary(Of String, Object)
	''' <summary>
	''' XmlIgnore excludes it from XML serialization, since it only repeats the field values.
	''' Repeated reads return the same dictionary object until some setter clears it, and its keys
	''' match the column names the loading constructors look up.
	''' </summary>
	<XmlIgnore()> Public Overrides ReadOnly Property Items() As Dictionary(Of String, Object)
		Get
			If (_items Is Nothing) Then
				_items = New Dictionary(Of String, Object)
				_items.Add("FloatMovementSummaryID", _floatMovementSummaryID)
				_items.Add("EntityID", _entityID)
				_items.Add("TradingDay", _tradingDay)
				_items.Add("LastClosing", _lastClosing)
				_items.Add("TillTopup", _tillTopup)
				_items.Add("TillSkim", _tillSkim)
				_items.Add("NotesBanking", _notesBanking)
				_items.Add("ChangeReceived", _changeReceived)
				_items.Add("OtherAdjustment", _otherAdjustment)
				_items.Add("ExpectedCount", _expectedCount)
				_items.Add("ActualCount", _actualCount)
				_items.Add("SyncId", _syncId)
			End If
			Return _items
		End Get
	End Property

#End Region

#Region " Shared Properties "
	<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
	Private Shared _empty As FloatMovementSummary
	Public Shared ReadOnly Property Empty() As FloatMovementSummary
		Get
			' Built once on first use, through the property setters. The instance is shared by
			' every caller of Empty, so assigning one of its properties changes what all later
			' callers of Empty see.
			If (_empty Is Nothing) Then
				_empty = New FloatMovementSummary()
				With _empty
					.FloatMovementSummaryID = Long.MinValue
					.EntityID = Integer.MinValue
					.TradingDay = MxConstants.DATETIME_NULL
					.LastClosing = Decimal.MinValue
					.TillTopup = Decimal.MinValue
					.TillSkim = Decimal.MinValue
					.NotesBanking = Decimal.MinValue
					.ChangeReceived = Decimal.MinValue
					.OtherAdjustment = Decimal.MinValue
					.ExpectedCount = Decimal.MinValue
					.ActualCount = Decimal.MinValue
					.SyncId = Nothing
				End With
			End If
			Return _empty
		End Get
	End Property
#End Region

End Class

''' <summary>
''' List of summaries that can be filled from one data reader holding many rows.
''' </summary>
<Serializable()> Public Class FloatMovementSummaryList
	Inherits List(Of FloatMovementSummary)

#Region " Constructors "
	Public Sub New()
		MyBase.New()
	End Sub

	''' <summary>
	''' Calls Read until it returns False and builds one summary per row, keeping the reader open
	''' between rows. An empty result set yields an empty list.
	''' </summary>
	Public Sub New(ByVal reader As IDataReader)
		While reader.Read
			MyBase.Add(New FloatMovementSummary(reader, False))
		End While
		' The IsClosed check skips a reader that is already closed; otherwise the reader is closed
		' once the loop ends, whatever number of rows it held.
		If Not reader.IsClosed Then reader.Close()
	End Sub
#End Region

	''' <summary>
	''' Copies the elements into a new List(Of MxBusinessObject) through ToArray, relying on array
	''' covariance. The new list holds the same object references, but adding to it or removing from
	''' it does not change this list.
	''' </summary>
	Public Function ToBusinessObjectList() As List(Of MxBusinessObject)
		Return New List(Of MxBusinessObject)(Me.ToArray)
	End Function

End Class
