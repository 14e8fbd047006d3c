' Holds one break within an attended shift and works out how many of its minutes go unpaid. An
' instance is filled from explicit values, a DataRow, the current row of an IDataReader, an
' IDictionary, or another instance. Each setter stores a value only when it differs, raises
' OnPropertyChanged, and clears the lazily built Items dictionary so the next read rebuilds it
' from current fields. CalculateUnpaidMinutes takes its times from BreakPayRange, which picks
' rostered or pay times by IsScheduled, and caps them with a caller-supplied range. The loaders
' fall back to the same minimum-value sentinels and MxConstants.DATETIME_NULL that the shared
' Empty instance sets.
Imports System.Reflection
Imports System.Xml.Serialization
Imports Brinofen.Common.Domain
Imports RENVATEC.Utilities

<Serializable()> _
Public Class AttendShiftBreak
	Inherits EntityBase

	''' <summary>
	''' Returns the deducted length of this break in minutes, measured on the range that
	''' DateHelper.CapDateRange gives back for dateCap and BreakPayRange. The result is fractional,
	''' because it comes from TimeSpan.TotalMinutes. For example, a returned range of 12:15 to 12:30
	''' gives 15.0, and 12:15:30 to 12:30 gives 14.5. The result is negative if the returned End is
	''' earlier than its Start.
	''' </summary>
	Public Function CalculateUnpaidMinutes(ByVal dateCap As Range(Of DateTime)) As Double
		' Only zero skips the calculation; any other value takes the Else branch, including
		' negatives and the Integer.MinValue fallback that the loaders assign when Deduct is
		' absent.
		If (Me.Deduct = 0) Then  'Not deducted.  Ignore entire segment.
			Return 0
		Else
			Dim cappedRange As Range(Of DateTime)
			' dateCap is passed first and the break's own range second; BreakPayRange is rebuilt
			' on this read, so it reflects the current IsScheduled and time fields.
			cappedRange = DateHelper.CapDateRange(dateCap, Me.BreakPayRange)

			'return calculated diff
			Return cappedRange.End.Subtract(cappedRange.Start).TotalMinutes
		End If
	End Function

	''' <summary>
	''' A new DateRange is built on every read and nothing is cached, so a change to IsScheduled or
	''' to any of the four times it uses shows up on the next call. BreakStartTime and BreakEndTime
	''' never take part in this range.
	''' </summary>
	Public ReadOnly Property BreakPayRange() As DateRange
		Get
			' For a scheduled break, the rostered times set the paid range. For any other break,
			' the pay times set it.
			If (Me.IsScheduled) Then
				Return New DateRange(Me.BreakRostStartTime, Me.BreakRostEndTime)
			Else
				Return New DateRange(Me.BreakPayStartTime, Me.BreakPayEndTime)
			End If
		End Get
	End Property

	#Region " Constructors "
	''' <summary>
	''' Creates a new instance of <see cref="AttendShiftBreak" />.
	''' </summary>
	''' <remarks>Creates an empty instance of <see cref="AttendShiftBreak" />.</remarks>
	Public Sub New()
		MyBase.New()
	End Sub

	''' <summary>
	''' Creates a new instance of <see cref="AttendShiftBreak" /> using the specified parameters.
	''' </summary>
	''' <param name="attendShiftBreakID">Datatype: System.Int64
	''' Allows Null: False</param>
	''' <param name="attendShiftID">Datatype: System.Int64
	''' Allows Null: False</param>
	''' <param name="employeeID">Datatype: System.Int64
	''' Allows Null: False</param>
	''' <param name="breakStartTime">Datatype: System.DateTime
	''' Allows Null: False</param>
	''' <param name="breakEndTime">Datatype: System.DateTime
	''' Allows Null: False</param>
	''' <param name="active">Datatype: System.Int32
	''' Allows Null: False</param>
	''' <param name="source">Datatype: System.String
	''' Allows Null: True</param>
	''' <param name="breakRostStartTime">Datatype: System.DateTime
	''' Allows Null: False</param>
	''' <param name="breakRostEndTime">Datatype: System.DateTime
	''' Allows Null: False</param>
	''' <param name="breakPayStartTime">Datatype: System.DateTime
	''' Allows Null: False</param>
	''' <param name="breakPayEndTime">Datatype: System.DateTime
	''' Allows Null: False</param>
	''' <param name="deduct">Datatype: System.Int32
	''' Allows Null: False</param>
	''' <param name="breakPayHours">Datatype: System.Double
	''' Allows Null: False</param>
	''' <param name="isScheduled">Datatype: System.Boolean
	''' Allows Null: False</param>
	Public Sub New( _
			ByVal attendShiftBreakID As Long, _
			ByVal attendShiftID As Long, _
			ByVal employeeID As Long, _
			ByVal breakStartTime As Date, _
			ByVal breakEndTime As Date, _
			ByVal active As Integer, _
			ByVal source As String, _
			ByVal breakRostStartTime As Date, _
			ByVal breakRostEndTime As Date, _
			ByVal breakPayStartTime As Date, _
			ByVal breakPayEndTime As Date, _
			ByVal deduct As Integer, _
			ByVal breakPayHours As Double, _
			ByVal isScheduled As Boolean)
		MyBase.New()
		' Fields are assigned directly, not through the setters, so no OnPropertyChanged is raised
		' and _items stays Nothing until Items is first read.
		_attendShiftBreakID = attendShiftBreakID
		_attendShiftID = attendShiftID
		_employeeID = employeeID
		_breakStartTime = breakStartTime
		_breakEndTime = breakEndTime
		_active = active
		_source = source
		_breakRostStartTime = breakRostStartTime
		_breakRostEndTime = breakRostEndTime
		_breakPayStartTime = breakPayStartTime
		_breakPayEndTime = breakPayEndTime
		_deduct = deduct
		_breakPayHours = breakPayHours
		_isScheduled = isScheduled
	End Sub

	''' <summary>
	''' Each field is looked up by column name, with the third argument as its fallback. A value
	''' read here is stored as is, with no range or ordering check between start and end times.
	''' </summary>
	Public Sub New(ByVal row As DataRow)
		_attendShiftBreakID = MxDataUtility.TryGetValueFromRow(Of Long)(row, "AttendShiftBreakID", Long.MinValue)
		_attendShiftID = MxDataUtility.TryGetValueFromRow(Of Long)(row, "AttendShiftID", Long.MinValue)
		_employeeID = MxDataUtility.TryGetValueFromRow(Of Long)(row, "EmployeeID", Long.MinValue)
		_breakStartTime = MxDataUtility.TryGetValueFromRow(Of Date)(row, "BreakStartTime", MxConstants.DATETIME_NULL)
		_breakEndTime = MxDataUtility.TryGetValueFromRow(Of Date)(row, "BreakEndTime", MxConstants.DATETIME_NULL)
		_active = MxDataUtility.TryGetValueFromRow(Of Integer)(row, "Active", Integer.MinValue)
		' Source falls back to Nothing here and in the reader constructor, but to String.Empty in
		' the dictionary constructor and in Empty, so code that compares against either must allow
		' for both.
		_source = MxDataUtility.TryGetValueFromRow(Of String)(row, "Source", Nothing)
		_breakRostStartTime = MxDataUtility.TryGetValueFromRow(Of Date)(row, "BreakRostStartTime", MxConstants.DATETIME_NULL)
		_breakRostEndTime = MxDataUtility.TryGetValueFromRow(Of Date)(row, "BreakRostEndTime", MxConstants.DATETIME_NULL)
		_breakPayStartTime = MxDataUtility.TryGetValueFromRow(Of Date)(row, "BreakPayStartTime", MxConstants.DATETIME_NULL)
		_breakPayEndTime = MxDataUtility.TryGetValueFromRow(Of Date)(row, "BreakPayEndTime", MxConstants.DATETIME_NULL)
		_deduct = MxDataUtility.TryGetValueFromRow(Of Integer)(row, "Deduct", Integer.MinValue)
		_breakPayHours = MxDataUtility.TryGetValueFromRow(Of Double)(row, "BreakPayHours", Double.MinValue)
		_isScheduled = MxDataUtility.TryGetValueFromRow(Of Boolean)(row, "IsScheduled", False)
	End Sub

	''' <summary>
	''' Creates a new instance of <see cref="AttendShiftBreak" /> using the current row
	''' from the specified <see cref="IDataReader" />.
	''' </summary>
	''' <param name="reader"><see cref="IDataReader" /> to populate from.</param>
	Public Sub New(ByVal reader As IDataReader)
		' Closes the reader after this single row, so this overload suits a reader that holds one
		' break; AttendShiftBreakList uses the two-argument form instead.
		Me.New(reader, True)
	End Sub

	''' <summary>
	''' Creates a new instance of <see cref="AttendShiftBreak" /> using the current row
	''' from the specified <see cref="IDataReader" />.
	''' </summary>
	''' <param name="reader"><see cref="IDataReader" /> to populate from.</param>
	''' <param name="closeAfterRead">Determines whether the reader is closed after reading.</param>
	Public Sub New(ByVal reader As IDataReader, ByVal closeAfterRead As Boolean)
		MyBase.New()
		' Reads only the row the reader is already positioned on, so the caller must have called
		' Read() first, as the AttendShiftBreakList reader constructor does in its loop.
		_attendShiftBreakID = MxDataUtility.TryGetValueFromReader(Of Long)(reader, "AttendShiftBreakID", Long.MinValue)
		_attendShiftID = MxDataUtility.TryGetValueFromReader(Of Long)(reader, "AttendShiftID", Long.MinValue)
		_employeeID = MxDataUtility.TryGetValueFromReader(Of Long)(reader, "EmployeeID", Long.MinValue)
		_breakStartTime = MxDataUtility.TryGetValueFromReader(Of Date)(reader, "BreakStartTime", MxConstants.DATETIME_NULL)
		_breakEndTime = MxDataUtility.TryGetValueFromReader(Of Date)(reader, "BreakEndTime", MxConstants.DATETIME_NULL)
		_active = MxDataUtility.TryGetValueFromReader(Of Integer)(reader, "Active", Integer.MinValue)
		_source = MxDataUtility.TryGetValueFromReader(Of String)(reader, "Source", Nothing)
		_breakRostStartTime = MxDataUtility.TryGetValueFromReader(Of Date)(reader, "BreakRostStartTime", MxConstants.DATETIME_NULL)
		_breakRostEndTime = MxDataUtility.TryGetValueFromReader(Of Date)(reader, "BreakRostEndTime", MxConstants.DATETIME_NULL)
		_breakPayStartTime = MxDataUtility.TryGetValueFromReader(Of Date)(reader, "BreakPayStartTime", MxConstants.DATETIME_NULL)
		_breakPayEndTime = MxDataUtility.TryGetValueFromReader(Of Date)(reader, "BreakPayEndTime", MxConstants.DATETIME_NULL)
		_deduct = MxDataUtility.TryGetValueFromReader(Of Integer)(reader, "Deduct", Integer.MinValue)
		_breakPayHours = MxDataUtility.TryGetValueFromReader(Of Double)(reader, "BreakPayHours", Double.MinValue)
		_isScheduled = MxDataUtility.TryGetValueFromReader(Of Boolean)(reader, "IsScheduled", False)
		' Closing here would end a multi-row read, which is why AttendShiftBreakList passes False
		' for every row and decides about closing once after its loop.
		If (closeAfterRead) Then reader.Close()
	End Sub

	''' <summary>
	''' Creates a new instance of <see cref="AttendShiftBreak" /> using the specified <see cref="IDictionary" />.
	''' </summary>
	''' <param name="dictionary"><see cref="IDictionary" /> to populate from.</param>
	Public Sub New(ByVal dictionary As IDictionary)
		MyBase.New()
		' Field order and fallbacks match the row and reader constructors, except for Source.
		_attendShiftBreakID = MxDataUtility.TryGetValueFromDictionary(Of Long)(dictionary, "AttendShiftBreakID", Long.MinValue)
		_attendShiftID = MxDataUtility.TryGetValueFromDictionary(Of Long)(dictionary, "AttendShiftID", Long.MinValue)
		_employeeID = MxDataUtility.TryGetValueFromDictionary(Of Long)(dictionary, "EmployeeID", Long.MinValue)
		_breakStartTime = MxDataUtility.TryGetValueFromDictionary(Of Date)(dictionary, "BreakStartTime", MxConstants.DATETIME_NULL)
		_breakEndTime = MxDataUtility.TryGetValueFromDictionary(Of Date)(dictionary, "BreakEndTime", MxConstants.DATETIME_NULL)
		_active = MxDataUtility.TryGetValueFromDictionary(Of Integer)(dictionary, "Active", Integer.MinValue)
		' Empty string, unlike the Nothing fallback of the row and reader constructors.
		_source = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "Source", String.Empty)
		_breakRostStartTime = MxDataUtility.TryGetValueFromDictionary(Of Date)(dictionary, "BreakRostStartTime", MxConstants.DATETIME_NULL)
		_breakRostEndTime = MxDataUtility.TryGetValueFromDictionary(Of Date)(dictionary, "BreakRostEndTime", MxConstants.DATETIME_NULL)
		_breakPayStartTime = MxDataUtility.TryGetValueFromDictionary(Of Date)(dictionary, "BreakPayStartTime", MxConstants.DATETIME_NULL)
		_breakPayEndTime = MxDataUtility.TryGetValueFromDictionary(Of Date)(dictionary, "BreakPayEndTime", MxConstants.DATETIME_NULL)
		_deduct = MxDataUtility.TryGetValueFromDictionary(Of Integer)(dictionary, "Deduct", Integer.MinValue)
		_breakPayHours = MxDataUtility.TryGetValueFromDictionary(Of Double)(dictionary, "BreakPayHours", Double.MinValue)
		_isScheduled = MxDataUtility.TryGetValueFromDictionary(Of Boolean)(dictionary, "IsScheduled", False)
	End Sub

	''' <summary>
	''' Creates a new instance of <see cref="AttendShiftBreak" /> that is a copy of the
	''' specified <see cref="AttendShiftBreak" />.
	''' </summary>
	''' <param name="source"><see cref="AttendShiftBreak" /> to copy.</param>
	Public Sub New(ByVal source As AttendShiftBreak)
		' Copies go through the public setters, so each value that differs from the new instance's
		' default raises OnPropertyChanged on the copy. Passing Nothing as source throws at the
		' first member access. All fields are value types except Source, whose string reference is
		' shared.
		With source
			Me.AttendShiftBreakID = .AttendShiftBreakID
			Me.AttendShiftID = .AttendShiftID
			Me.EmployeeID = .EmployeeID
			Me.BreakStartTime = .BreakStartTime
			Me.BreakEndTime = .BreakEndTime
			Me.Active = .Active
			Me.Source = .Source
			Me.BreakRostStartTime = .BreakRostStartTime
			Me.BreakRostEndTime = .BreakRostEndTime
			Me.BreakPayStartTime = .BreakPayStartTime
			Me.BreakPayEndTime = .BreakPayEndTime
			Me.Deduct = .Deduct
			Me.BreakPayHours = .BreakPayHours
			Me.IsScheduled = .IsScheduled
		End With
	End Sub
	#End Region

	#Region " Public Properties "
	''' <summary>
	''' Cache for Items; every setter sets it back to Nothing so the dictionary never outlives a
	''' change to a field.
	''' </summary>
	Private _items As Dictionary(Of String, Object)

	''' <summary>
	''' XmlIgnore keeps this derived dictionary out of XML serialization; the individual properties
	''' already carry the same data.
	''' </summary>
	<XmlIgnore()> _
	Public Overrides ReadOnly Property Items() As System.Collections.Generic.Dictionary(Of String, Object)
		Get
			' Built on first read only. The dictionary holds boxed copies of the fields, so
			' editing its entries does not change the object, and the same dictionary instance is
			' returned until a setter clears it.
			If (_items Is Nothing) Then
				_items = New Dictionary(Of String, Object)()
				_items.Add("AttendShiftBreakID", _attendShiftBreakID)
				_items.Add("AttendShiftID", _attendShiftID)
				_items.Add("EmployeeID", _employeeID)
				_items.Add("BreakStartTime", _breakStartTime)
				_items.Add("BreakEndTime", _breakEndTime)
				_items.Add("Active", _active)
				_items.Add("Source", _source)
				_items.Add("BreakRostStartTime", _breakRostStartTime)
				_items.Add("BreakRostEndTime", _breakRostEndTime)
				_items.Add("BreakPayStartTime", _breakPayStartTime)
				_items.Add("BreakPayEndTime", _breakPayEndTime)
				_items.Add("Deduct", _deduct)
				_items.Add("BreakPayHours", _breakPayHours)
				_items.Add("IsScheduled", _isScheduled)
			End If
			Return _items
		End Get
	End Property

	Public Overridable Property AttendShiftBreakID() As Long
		Get
			Return _attendShiftBreakID
		End Get
		Set(ByVal value As Long)
			' For a value type, CObj never yields Nothing, so the whole condition comes down to
			' Not _attendShiftBreakID.Equals(value). Setting 5 over 5 does nothing; setting 6 over
			' 5 stores it, raises "AttendShiftBreakID" and drops the Items cache. Every numeric,
			' date and Boolean setter below follows the same pattern.
			If (CObj(_attendShiftBreakID) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse (CObj(value) IsNot Nothing AndAlso Not _attendShiftBreakID.Equals(value) OrElse CObj(value) Is Nothing AndAlso CObj(_attendShiftBreakID) IsNot Nothing) Then
				_attendShiftBreakID = value
				Me.OnPropertyChanged("AttendShiftBreakID")
				_items = Nothing
			End If
		End Set
	End Property
	''' <summary>
	''' Hides the backing field in the debugger so each value appears once, under its property.
	''' </summary>
	<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
	Private _attendShiftBreakID As Long

	Public Overridable Property AttendShiftID() As Long
		Get
			Return _attendShiftID
		End Get
		Set(ByVal value As Long)
			If (CObj(_attendShiftID) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse (CObj(value) IsNot Nothing AndAlso Not _attendShiftID.Equals(value) OrElse CObj(value) Is Nothing AndAlso CObj(_attendShiftID) IsNot Nothing) Then
				_attendShiftID = value
				Me.OnPropertyChanged("AttendShiftID")
				_items = Nothing
			End If
		End Set
	End Property
	<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
	Private _attendShiftID As Long

	Public Overridable Property EmployeeID() As Long
		Get
			Return _employeeID
		End Get
		Set(ByVal value As Long)
			If (CObj(_employeeID) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse (CObj(value) IsNot Nothing AndAlso Not _employeeID.Equals(value) OrElse CObj(value) Is Nothing AndAlso CObj(_employeeID) IsNot Nothing) Then
				_employeeID = value
				Me.OnPropertyChanged("EmployeeID")
				_items = Nothing
			End If
		End Set
	End Property
	<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
	Private _employeeID As Long

	Public Overridable Property BreakStartTime() As DateTime
		Get
			Return _breakStartTime
		End Get
		Set(ByVal value As DateTime)
			' DateTime.Equals compares ticks only, so two times with the same ticks but different
			' Kind count as equal and raise no change.
			If (CObj(_breakStartTime) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse (CObj(value) IsNot Nothing AndAlso Not _breakStartTime.Equals(value) OrElse CObj(value) Is Nothing AndAlso CObj(_breakStartTime) IsNot Nothing) Then
				_breakStartTime = value
				Me.OnPropertyChanged("BreakStartTime")
				_items = Nothing
			End If
		End Set
	End Property
	<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
	Private _breakStartTime As DateTime

	Public Overridable Property BreakEndTime() As DateTime
		Get
			Return _breakEndTime
		End Get
		Set(ByVal value As DateTime)
			If (CObj(_breakEndTime) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse (CObj(value) IsNot Nothing AndAlso Not _breakEndTime.Equals(value) OrElse CObj(value) Is Nothing AndAlso CObj(_breakEndTime) IsNot Nothing) Then
				_breakEndTime = value
				Me.OnPropertyChanged("BreakEndTime")
				_items = Nothing
			End If
		End Set
	End Property
	<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
	Private _breakEndTime As DateTime

	Public Overridable Property Active() As Integer
		Get
			Return _active
		End Get
		Set(ByVal value As Integer)
			If (CObj(_active) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse (CObj(value) IsNot Nothing AndAlso Not _active.Equals(value) OrElse CObj(value) Is Nothing AndAlso CObj(_active) IsNot Nothing) Then
				_active = value
				Me.OnPropertyChanged("Active")
				_items = Nothing
			End If
		End Set
	End Property
	<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
	Private _active As Integer

	Public Overridable Property Source() As String
		Get
			Return _source
		End Get
		Set(ByVal value As String)
			' Unlike the value-type setters, these null checks take effect. Nothing to "x" passes
			' the first clause before _source.Equals could run on Nothing; "x" to Nothing passes
			' the last clause. The comparison is ordinal and case-sensitive, so "abc" to "ABC"
			' counts as a change.
			If (_source Is Nothing AndAlso value IsNot Nothing) OrElse (value IsNot Nothing AndAlso Not _source.Equals(value) OrElse value Is Nothing AndAlso _source IsNot Nothing) Then
				_source = value
				Me.OnPropertyChanged("Source")
				_items = Nothing
			End If
		End Set
	End Property
	<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
	Private _source As String

	Public Overridable Property BreakRostStartTime() As DateTime
		Get
			Return _breakRostStartTime
		End Get
		Set(ByVal value As DateTime)
			If (CObj(_breakRostStartTime) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse (CObj(value) IsNot Nothing AndAlso Not _breakRostStartTime.Equals(value) OrElse CObj(value) Is Nothing AndAlso CObj(_breakRostStartTime) IsNot Nothing) Then
				_breakRostStartTime = value
				Me.OnPropertyChanged("BreakRostStartTime")
				_items = Nothing
			End If
		End Set
	End Property
	<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
	Private _breakRostStartTime As DateTime

	Public Overridable Property BreakRostEndTime() As DateTime
		Get
			Return _breakRostEndTime
		End Get
		Set(ByVal value As DateTime)
			If (CObj(_breakRostEndTime) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse (CObj(value) IsNot Nothing AndAlso Not _breakRostEndTime.Equals(value) OrElse CObj(value) Is Nothing AndAlso CObj(_breakRostEndTime) IsNot Nothing) Then
				_breakRostEndTime = value
				Me.OnPropertyChanged("BreakRostEndTime")
				_items = Nothing
			End If
		End Set
	End Property
	<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
	Private _breakRostEndTime As DateTime

	Public Overridable Property BreakPayStartTime() As DateTime
		Get
			Return _breakPayStartTime
		End Get
		Set(ByVal value As DateTime)
			If (CObj(_breakPayStartTime) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse (CObj(value) IsNot Nothing AndAlso Not _breakPayStartTime.Equals(value) OrElse CObj(value) Is Nothing AndAlso CObj(_breakPayStartTime) IsNot Nothing) Then
				_breakPayStartTime = value
				Me.OnPropertyChanged("BreakPayStartTime")
				_items = Nothing
			End If
		End Set
	End Property
	<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
	Private _breakPayStartTime As DateTime

	Public Overridable Property BreakPayEndTime() As DateTime
		Get
			Return _breakPayEndTime
		End Get
		Set(ByVal value As DateTime)
			If (CObj(_breakPayEndTime) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse (CObj(value) IsNot Nothing AndAlso Not _breakPayEndTime.Equals(value) OrElse CObj(value) Is Nothing AndAlso CObj(_breakPayEndTime) IsNot Nothing) Then
				_breakPayEndTime = value
				Me.OnPropertyChanged("BreakPayEndTime")
				_items = Nothing
			End If
		End Set
	End Property
	<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
	Private _breakPayEndTime As DateTime

	Public Overridable Property Deduct() As Integer
		Get
			Return _deduct
		End Get
		Set(ByVal value As Integer)
			' The comparison is exact, so any new integer raises a change, even one with the same
			' zero or nonzero meaning for CalculateUnpaidMinutes.
			If (CObj(_deduct) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse (CObj(value) IsNot Nothing AndAlso Not _deduct.Equals(value) OrElse CObj(value) Is Nothing AndAlso CObj(_deduct) IsNot Nothing) Then
				_deduct = value
				Me.OnPropertyChanged("Deduct")
				_items = Nothing
			End If
		End Set
	End Property
	<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
	Private _deduct As Integer

	Public Overridable Property BreakPayHours() As Double
		Get
			Return _breakPayHours
		End Get
		Set(ByVal value As Double)
			' Double.Equals treats NaN as equal to NaN, so assigning NaN twice raises only one
			' notification. Values that differ only in the last bit still count as a change.
			If (CObj(_breakPayHours) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse (CObj(value) IsNot Nothing AndAlso Not _breakPayHours.Equals(value) OrElse CObj(value) Is Nothing AndAlso CObj(_breakPayHours) IsNot Nothing) Then
				_breakPayHours = value
				Me.OnPropertyChanged("BreakPayHours")
				_items = Nothing
			End If
		End Set
	End Property
	<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
	Private _breakPayHours As Double

	Public Overridable Property IsScheduled() As Boolean
		Get
			Return _isScheduled
		End Get
		Set(ByVal value As Boolean)
			' Flipping this switches BreakPayRange between rostered and pay times, so unpaid
			' minutes computed earlier may no longer match.
			If (CObj(_isScheduled) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse (CObj(value) IsNot Nothing AndAlso Not _isScheduled.Equals(value) OrElse CObj(value) Is Nothing AndAlso CObj(_isScheduled) IsNot Nothing) Then
				_isScheduled = value
				Me.OnPropertyChanged("IsScheduled")
				_items = Nothing
			End If
		End Set
	End Property
	<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
	Private _isScheduled As Boolean
	#End Region

	#Region " Published Properties "
	<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
	Private Shared _empty As AttendShiftBreak

	''' <summary>
	''' Built on first access and then kept in a shared field, so every access returns the same
	''' instance and a change made through its setters is seen by every later caller.
	''' </summary>
	Public Shared ReadOnly Property Empty() As AttendShiftBreak
		Get
			If (_empty Is Nothing) Then
				' The parameterless constructor leaves the fields at language defaults, so each
				' assignment below that differs from them goes through the setter and raises
				' OnPropertyChanged on this new object.
				_empty = New AttendShiftBreak()
				With _empty
					.AttendShiftBreakID = Long.MinValue
					.AttendShiftID = Long.MinValue
					.EmployeeID = Long.MinValue
					.BreakStartTime = MxConstants.DATETIME_NULL
					.BreakEndTime = MxConstants.DATETIME_NULL
					.Active = Integer.MinValue
					' String.Empty, while the row and reader constructors fall back to Nothing for
					' a missing Source.
					.Source = String.Empty
					.BreakRostStartTime = MxConstants.DATETIME_NULL
					.BreakRostEndTime = MxConstants.DATETIME_NULL
					.BreakPayStartTime = MxConstants.DATETIME_NULL
					.BreakPayEndTime = MxConstants.DATETIME_NULL
					' Integer.MinValue is nonzero, so CalculateUnpaidMinutes on Empty takes the
					' deducted branch rather than returning 0.
					.Deduct = Integer.MinValue
					.BreakPayHours = Double.MinValue
					.IsScheduled = False
				End With
			End If
			Return _empty
		End Get
	End Property
	#End Region

	#Region " Public Methods "
	''' <summary>
	''' Gets an array of <see cref="PropertyInfo" /> objects for this class.
	''' </summary>
	''' <returns>An array of <see cref="PropertyInfo" /> objects for this class.</returns>
	Public Overloads Shared Function PropertyInformation() As PropertyInfoCollection
		' A new collection is built on every call, in the same fixed order as the constructors and
		' Items. Type.GetProperty returns Nothing for a name it cannot find, so renaming a
		' property without updating its string here adds Nothing to the collection.
		Dim propertyInfoCollection As New PropertyInfoCollection()
		Dim myType As Type = GetType(AttendShiftBreak)
		propertyInfoCollection.Add(myType.GetProperty("AttendShiftBreakID"))
		propertyInfoCollection.Add(myType.GetProperty("AttendShiftID"))
		propertyInfoCollection.Add(myType.GetProperty("EmployeeID"))
		propertyInfoCollection.Add(myType.GetProperty("BreakStartTime"))
		propertyInfoCollection.Add(myType.GetProperty("BreakEndTime"))
		propertyInfoCollection.Add(myType.GetProperty("Active"))
		propertyInfoCollection.Add(myType.GetProperty("Source"))
		propertyInfoCollection.Add(myType.GetProperty("BreakRostStartTime"))
		propertyInfoCollection.Add(myType.GetProperty("BreakRostEndTime"))
		propertyInfoCollection.Add(myType.GetProperty("BreakPayStartTime"))
		propertyInfoCollection.Add(myType.GetProperty("BreakPayEndTime"))
		propertyInfoCollection.Add(myType.GetProperty("Deduct"))
		propertyInfoCollection.Add(myType.GetProperty("BreakPayHours"))
		propertyInfoCollection.Add(myType.GetProperty("IsScheduled"))
		Return propertyInfoCollection
	End Function

	''' <summary>
	''' Gets an array of <see cref="PropertyInfo" /> objects for this <see cref="IDataReader" />.
	''' </summary>
	''' <returns>An array of <see cref="PropertyInfo" /> objects for this <see cref="IDataReader" />.</returns>
	Public Overloads Shared Function ReaderPropertyInformation() As PropertyInfoCollection
		' Returns the same list as PropertyInformation. AttendShiftBreakList.CreateReader passes
		' it to MxBusinessObjectDataReader, so changes to that list change which properties the
		' reader offers and in what order.
		Return PropertyInformation()
	End Function
	#End Region
End Class
