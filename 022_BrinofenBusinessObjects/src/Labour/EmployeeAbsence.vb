#Region " Includes "

Imports System
Imports System.Text
Imports System.Diagnostics
Imports System.Data
Imports System.Collections
Imports System.Collections.Generic
Imports System.Reflection
Imports RENVATEC.Utilities

#End Region

#Region " EmployeeAbsence "

Namespace Labour

    ''' <summary>
    ''' Absence record for one employee. Every property setter clears the cached Items dictionary,
    ''' so Items always reflects the current field values after any assignment through a property.
    ''' </summary>
    <Serializable()>
    Public Class EmployeeAbsence
        Inherits LabourTimeSpan


#Region " Declarations "

        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Private _employeeAbsenceID As Integer
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Private _employeeID As Long
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Private _entityID As Long
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Private _absenceReasonID As Integer
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Private _employeeName As String
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Private _startDate As Date
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Private _endDate As Date
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Private _hours As Double
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Private _rate As Decimal
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Private _total As Decimal
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Private _created As Date
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Private _updated As Date

#End Region

#Region " Properties "

        ''' <summary>True if this record should use hours</summary>
        Public ReadOnly Property UseHours() As Boolean
            Get
                ' Only a positive value counts. Zero and the Double.MinValue default used for a
                ' missing Hours column, a missing dictionary key or Empty all give a full-day
                ' range.
                Return Hours > 0
            End Get
        End Property

        ''' <summary>The date range for this absence</summary>
        Public ReadOnly Property AbsenceRange() As DateRange
            Get
                Return New DateRange(StartDate, EndDate)
            End Get
        End Property

        ''' <summary>The date range that this current absence spans and should be used for payment.</summary>
        ''' <value>A non-inclusive range of dates that this absence spans for the purpose of pay.</value>
        ''' <remarks>
        ''' Since hour leave is only supported for a one day period, this is possible
        ''' when handling leave in time marking.  This will allow time marking to find the corresponding
        ''' shifts and pay them with hours lost instead of full pays. But for payroll the entire day
        ''' is taken out of the employee's leave but using the total for payment, so for pay range purposes
        ''' we must not use the calculated dates.
        ''' </remarks>
        Public Overrides Property PayRange() As DateRange
            Get
                'Use the absence range as normal
                Dim result As DateRange = AbsenceRange
                'If this record uses hours then adjust it accordingly
                If (UseHours) Then
                    ' An hours absence ends that many hours after the start and ignores EndDate.
                    ' For example, a start of 09:00 with Hours = 3.5 gives a pay range ending at
                    ' 12:30 the same day.
                    result = New DateRange(AbsenceRange.Start, AbsenceRange.Start.AddHours(Hours))
                End If
                ' This is a new DateRange on every read, so changing the returned object does not
                ' change this record.
                Return result
            End Get
            Set(ByVal value As DateRange)
                'Decompose the daterange into it's parts and pass it back to the original dates
                'Note: This will lose the hours rule in the case that the hours require the time to elapse
                'into the next day. If more accuracy is needed, then the backing field MUST be used. 
                Me.StartDate = value.Start
                ' Writing a pay range back replaces EndDate with the range end and leaves Hours
                ' unchanged. Reading an hours range and assigning it back therefore overwrites the
                ' stored end date with start plus hours.
                Me.EndDate = value.End
            End Set
        End Property

        ''' <summary>
        ''' Each setter below follows the same rule: store the value, then drop the Items cache so
        ''' the next read rebuilds it.
        ''' </summary>
        Public Overridable Property EmployeeAbsenceID() As Integer
            Get
                Return _employeeAbsenceID
            End Get
            Set(ByVal value As Integer)
                _employeeAbsenceID = value
                'Reset the internal dictionary
                _items = Nothing
            End Set
        End Property

        Public Overridable Property EmployeeID() As Long
            Get
                Return _employeeID
            End Get
            Set(ByVal value As Long)
                _employeeID = value
                'Reset the internal dictionary
                _items = Nothing
            End Set
        End Property

        Public Overridable Property EntityID() As Long
            Get
                Return _entityID
            End Get
            Set(ByVal value As Long)
                _entityID = value
                'Reset the internal dictionary
                _items = Nothing
            End Set
        End Property

        Public Overridable Property AbsenceReasonID() As Integer
            Get
                Return _absenceReasonID
            End Get
            Set(ByVal value As Integer)
                _absenceReasonID = value
                'Reset the internal dictionary
                _items = Nothing
            End Set
        End Property

        Public Overridable Property EmployeeName() As String
            Get
                Return _employeeName
            End Get
            Set(ByVal value As String)
                _employeeName = value
                'Reset the internal dictionary
                _items = Nothing
            End Set
        End Property

        Public Overridable Property StartDate() As Date
            Get
                Return _startDate
            End Get
            Set(ByVal value As Date)
                _startDate = value
                'Reset the internal dictionary
                _items = Nothing
            End Set
        End Property

        Public Overridable Property EndDate() As Date
            Get
                Return _endDate
            End Get
            Set(ByVal value As Date)
                _endDate = value
                'Reset the internal dictionary
                _items = Nothing
            End Set
        End Property

        Public Overridable Property Hours() As Double
            Get
                Return _hours
            End Get
            Set(ByVal value As Double)
                _hours = value
                'Reset the internal dictionary
                _items = Nothing
            End Set
        End Property

        Public Overridable Property Rate() As Decimal
            Get
                Return _rate
            End Get
            Set(ByVal value As Decimal)
                _rate = value
                'Reset the internal dictionary
                _items = Nothing
            End Set
        End Property

        Public Overridable Property Total() As Decimal
            Get
                Return _total
            End Get
            Set(ByVal value As Decimal)
                _total = value
                'Reset the internal dictionary
                _items = Nothing
            End Set
        End Property

        Public Overridable Property Created() As Date
            Get
                Return _created
            End Get
            Set(ByVal value As Date)
                _created = value
                'Reset the internal dictionary
                _items = Nothing
            End Set
        End Property

        Public Overridable Property Updated() As Date
            Get
                Return _updated
            End Get
            Set(ByVal value As Date)
                _updated = value
                'Reset the internal dictionary
                _items = Nothing
            End Set
        End Property

#End Region

#Region " Constructors "

        ''' <summary>Initialises a new instance.</summary>
        Public Sub New()
            MyBase.New()

        End Sub

        ''' <summary>Initialises a new instance.</summary>
        Public Sub New(ByVal employeeAbsenceID As Integer, _
            ByVal employeeID As Long, _
            ByVal entityID As Long, _
            ByVal absenceReasonID As Integer, _
            ByVal employeeName As String, _
            ByVal startDate As Date, _
            ByVal endDate As Date, _
            ByVal hours As Double, _
            ByVal rate As Decimal, _
            ByVal total As Decimal, _
            ByVal created As Date, _
            ByVal updated As Date)

            MyBase.New()

            ' Fields are assigned directly rather than through the setters. This is enough because
            ' a new instance has no Items cache yet.
            _employeeAbsenceID = employeeAbsenceID
            _employeeID = employeeID
            _entityID = entityID
            _absenceReasonID = absenceReasonID
            _employeeName = employeeName
            _startDate = startDate
            _endDate = endDate
            _hours = hours
            _rate = rate
            _total = total
            _created = created
            _updated = updated

        End Sub

        ''' <summary>
        ''' Initialises a new instance based on the values from the 
        ''' supplied data reader.
        ''' </summary>
        ''' <param name="reader">The data reader to extract the values from.</param>
        ''' <param name="closeAfterRead">
        ''' True to close the data reader after reading the values.
        ''' The default is true.
        ''' </param>
        Public Sub New(ByVal reader As IDataReader, Optional ByVal closeAfterRead As Boolean = True)
            ' With the default closeAfterRead = True the reader is closed after this one record.
            ' Pass False when building several instances from one reader in a loop.
            MyBase.New()

            'Extract the values from the data reader
            'Account for the possibility that one or more of these columns will not be present
            _employeeAbsenceID = MxDataUtility.TryGetValueFromReader(Of Integer)(reader, "EmployeeAbsenceID", Integer.MinValue)
            ' A missing column falls back to the MinValue or DATETIME_NULL markers, the same
            ' values Empty uses. Code comparing against Empty or MinValue depends on these
            ' defaults staying aligned.
            _employeeID = MxDataUtility.TryGetValueFromReader(Of Long)(reader, "EmployeeID", Long.MinValue)
            _entityID = MxDataUtility.TryGetValueFromReader(Of Long)(reader, "EntityID", Long.MinValue)
            _absenceReasonID = MxDataUtility.TryGetValueFromReader(Of Integer)(reader, "AbsenceReasonID", Integer.MinValue)
            ' A missing name yields Nothing here, while the dictionary constructor and Empty use
            ' String.Empty. Callers checking for "no name" must handle both.
            _employeeName = MxDataUtility.TryGetValueFromReader(Of String)(reader, "EmployeeName", Nothing)
            _startDate = MxDataUtility.TryGetValueFromReader(Of Date)(reader, "StartDate", MxConstants.DATETIME_NULL)
            _endDate = MxDataUtility.TryGetValueFromReader(Of Date)(reader, "EndDate", MxConstants.DATETIME_NULL)
            ' Double.MinValue is negative, so a record without an Hours column never reports
            ' UseHours.
            _hours = MxDataUtility.TryGetValueFromReader(Of Double)(reader, "Hours", Double.MinValue)
            _rate = MxDataUtility.TryGetValueFromReader(Of Decimal)(reader, "Rate", Decimal.MinValue)
            _total = MxDataUtility.TryGetValueFromReader(Of Decimal)(reader, "Total", Decimal.MinValue)
            _created = MxDataUtility.TryGetValueFromReader(Of Date)(reader, "Created", MxConstants.DATETIME_NULL)
            _updated = MxDataUtility.TryGetValueFromReader(Of Date)(reader, "Updated", MxConstants.DATETIME_NULL)

            'Close the reader if specified
            If (closeAfterRead) Then reader.Close()

        End Sub

        ''' <summary>Initialises a new instance from the given dictionary.</summary>
        ''' <param name="dictionary">The dictionary object to initialise from.</param>
        Public Sub New(ByVal dictionary As IDictionary)
            ' The dictionary is only read, never modified. Missing keys take the same defaults as
            ' the reader constructor, except EmployeeName.
            MyBase.New()

            'Extract the values from the dictionary
            _employeeAbsenceID = MxDataUtility.TryGetValueFromDictionary(Of Integer)(dictionary, "EmployeeAbsenceID", Integer.MinValue)
            _employeeID = MxDataUtility.TryGetValueFromDictionary(Of Long)(dictionary, "EmployeeID", Long.MinValue)
            _entityID = MxDataUtility.TryGetValueFromDictionary(Of Long)(dictionary, "EntityID", Long.MinValue)
            _absenceReasonID = MxDataUtility.TryGetValueFromDictionary(Of Integer)(dictionary, "AbsenceReasonID", Integer.MinValue)
            ' A missing name becomes String.Empty here, not Nothing as in the reader constructor.
            _employeeName = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "EmployeeName", String.Empty)
            _startDate = MxDataUtility.TryGetValueFromDictionary(Of Date)(dictionary, "StartDate", MxConstants.DATETIME_NULL)
            _endDate = MxDataUtility.TryGetValueFromDictionary(Of Date)(dictionary, "EndDate", MxConstants.DATETIME_NULL)
            _hours = MxDataUtility.TryGetValueFromDictionary(Of Double)(dictionary, "Hours", Double.MinValue)
            _rate = MxDataUtility.TryGetValueFromDictionary(Of Decimal)(dictionary, "Rate", Decimal.MinValue)
            _total = MxDataUtility.TryGetValueFromDictionary(Of Decimal)(dictionary, "Total", Decimal.MinValue)
            _created = MxDataUtility.TryGetValueFromDictionary(Of Date)(dictionary, "Created", MxConstants.DATETIME_NULL)
            _updated = MxDataUtility.TryGetValueFromDictionary(Of Date)(dictionary, "Updated", MxConstants.DATETIME_NULL)

        End Sub

        ''' <summary>
        ''' Initialises a new instance based on the values from the
        ''' supplied source object.
        ''' </summary>
        ''' <param name="source">The source object to extract the values from.</param>
        Public Sub New(ByVal source As EmployeeAbsence)
            ' A Nothing source throws on the first property read. Values are copied one by one, so
            ' the new instance does not share the source's Items cache.
            MyBase.New()

            'Use the Properties so as to not blat Read Only or Writable data.
            Me.EmployeeAbsenceID = source.EmployeeAbsenceID
            Me.EmployeeID = source.EmployeeID
            Me.EntityID = source.EntityID
            Me.AbsenceReasonID = source.AbsenceReasonID
            Me.EmployeeName = source.EmployeeName
            Me.StartDate = source.StartDate
            Me.EndDate = source.EndDate
            Me.Hours = source.Hours
            Me.Rate = source.Rate
            Me.Total = source.Total
            Me.Created = source.Created
            Me.Updated = source.Updated
        End Sub

#End Region

#Region " IPropertyCollection Methods "

        ''' <summary>
        ''' Lazily built snapshot of the field values, cleared by every setter. Editing the returned
        ''' dictionary does not change the fields, and it is thrown away on the next property
        ''' assignment.
        ''' </summary>
        Private _items As Dictionary(Of String, Object)

        ''' <summary>Gets a dictionary of property values keyed on property names.</summary>
        <Xml.Serialization.XmlIgnore()>
        Public Overrides ReadOnly Property Items() As Dictionary(Of String, Object)
            Get
                ' The dictionary is only built when the cache has been cleared or never built.
                ' Repeated reads without an assignment in between return the same dictionary
                ' instance.
                If (_items Is Nothing) Then
                    _items = New Dictionary(Of String, Object)
                    _items.Add("EmployeeAbsenceID", _employeeAbsenceID)
                    _items.Add("EmployeeID", _employeeID)
                    _items.Add("EntityID", _entityID)
                    _items.Add("AbsenceReasonID", _absenceReasonID)
                    _items.Add("EmployeeName", _employeeName)
                    _items.Add("StartDate", _startDate)
                    _items.Add("EndDate", _endDate)
                    _items.Add("Hours", _hours)
                    _items.Add("Rate", _rate)
                    _items.Add("Total", _total)
                    _items.Add("Created", _created)
                    _items.Add("Updated", _updated)
                End If
                Return _items
            End Get
        End Property


#End Region

#Region " Empty "

        ''' <summary>Gets an empty EmployeeAbsence</summary>
        Public Shared ReadOnly Property Empty() As EmployeeAbsence
            Get
                ' The instance is created on first use and every later call returns that same
                ' shared object. A value set on it through the public setters is seen by all
                ' callers of Empty.
                If (_empty Is Nothing) Then
                    _empty = New EmployeeAbsence()
                    With _empty
                        .EmployeeAbsenceID = Integer.MinValue
                        .EmployeeID = Long.MinValue
                        .EntityID = Long.MinValue
                        .AbsenceReasonID = Integer.MinValue
                        .EmployeeName = String.Empty
                        .StartDate = MxConstants.DATETIME_NULL
                        .EndDate = MxConstants.DATETIME_NULL
                        ' This makes UseHours false, so PayRange for Empty is the plain StartDate
                        ' to EndDate range.
                        .Hours = Double.MinValue
                        .Rate = Decimal.MinValue
                        .Total = Decimal.MinValue
                        .Created = MxConstants.DATETIME_NULL
                        .Updated = MxConstants.DATETIME_NULL
                    End With
                End If
                Return _empty
            End Get
        End Property
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Private Shared _empty As EmployeeAbsence

#End Region

#Region " Overrides "

        ''' <summary>Returns the string representation of the object.</summary>
        ''' <returns>String</returns>
        Public Overrides Function ToString() As String
            Dim result As New StringBuilder()
            result.Append("[EmployeeAbsence:")
            ' Reading Items here builds the cache if it is absent. The If(..., "null") only
            ' applies to reference values, such as a missing EmployeeName from a reader, because
            ' boxed numbers and dates are never Nothing.
            result.AppendFormat(" {0}='{1:}'", "EmployeeAbsenceID", If(Me.Items("EmployeeAbsenceID"), "null"))
            result.AppendFormat(" {0}='{1:}'", "EmployeeID", If(Me.Items("EmployeeID"), "null"))
            result.AppendFormat(" {0}='{1:}'", "EntityID", If(Me.Items("EntityID"), "null"))
            result.AppendFormat(" {0}='{1:}'", "AbsenceReasonID", If(Me.Items("AbsenceReasonID"), "null"))
            result.AppendFormat(" {0}='{1:}'", "EmployeeName", If(Me.Items("EmployeeName"), "null"))
            result.AppendFormat(" {0}='{1:}'", "StartDate", If(Me.Items("StartDate"), "null"))
            result.AppendFormat(" {0}='{1:}'", "EndDate", If(Me.Items("EndDate"), "null"))
            result.AppendFormat(" {0}='{1:}'", "Hours", If(Me.Items("Hours"), "null"))
            result.AppendFormat(" {0}='{1:}'", "Rate", If(Me.Items("Rate"), "null"))
            result.AppendFormat(" {0}='{1:}'", "Total", If(Me.Items("Total"), "null"))
            result.AppendFormat(" {0}='{1:}'", "Created", If(Me.Items("Created"), "null"))
            result.AppendFormat(" {0}='{1:}'", "Updated", If(Me.Items("Updated"), "null"))
            result.Append("]")
            Return result.ToString()
        End Function

#End Region

#Region " Sorting and Filtering "

        ''' <remarks>if you add a PropertyInfo member to as a public field to this class,
        ''' and you want to be a able to sort and filter but do not want to expose it as
        ''' public data, then add it here to be recognised by this class's  PropertyInfo
        ''' lookup tool.
        ''' </remarks>
        Public Shared Function PropertyInformation() As PropertyInfoCollection
            ' Type.GetProperty returns Nothing for a name that is not a public property. A renamed
            ' property that is not updated here therefore adds a Nothing entry rather than
            ' failing.
            Dim result As New PropertyInfoCollection()
            Dim type As Type = GetType(EmployeeAbsence)
            result.Add(type.GetProperty("EmployeeAbsenceID"))
            result.Add(type.GetProperty("EmployeeID"))
            result.Add(type.GetProperty("EntityID"))
            result.Add(type.GetProperty("AbsenceReasonID"))
            result.Add(type.GetProperty("EmployeeName"))
            result.Add(type.GetProperty("StartDate"))
            result.Add(type.GetProperty("EndDate"))
            result.Add(type.GetProperty("Hours"))
            result.Add(type.GetProperty("Rate"))
            result.Add(type.GetProperty("Total"))
            result.Add(type.GetProperty("Created"))
            result.Add(type.GetProperty("Updated"))
            Return result
        End Function

        ''' <remarks>if you add a PropertyInfo member to as a public field to this class,
        ''' and you want to be a able to sort and filter but do not want to retrieve
        ''' it from the database, then add it here to be recognised by this class's 
        ''' PropertyInfo lookup tool.
        ''' </remarks>
        Public Shared Function ReaderPropertyInformation() As PropertyInfoCollection
            ' Every property listed for sorting and filtering is also expected from the database,
            ' so both lists are the same.
            Return PropertyInformation()
        End Function

#End Region

    End Class

#End Region

End Namespace
