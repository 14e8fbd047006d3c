Imports System.ComponentModel
Imports Brinofen.Common.Data
Imports System.Data
Imports System.Text
Imports Brinofen.Common.Domain
Imports System.Runtime.CompilerServices
Imports RENVATEC.Utilities
Imports Brinofen.Common
Imports Brinofen.BusinessObjects.Labour
Imports System.Reflection
Imports System.Xml.Serialization

Namespace Labour

    ''' <summary>
    ''' An aggregation of all cost for a given Employee for a given Job on a given Trading Day
    ''' </summary>
    <Serializable()>
    Public Class LabourPay
        Inherits EntityBase
#Region " Entity Properties "

#Region " TradingDay "

        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Private _tradingDay As DateTime


        ''' <remarks>Type: <see cref="System.DateTime"/></remarks>
        Public Overridable Property TradingDay() As DateTime
            Get
                Return Me._tradingDay
            End Get
            Set(ByVal value As DateTime)
                ' Boxing a value type never yields Nothing, so only the Equals test decides. An
                ' unchanged value raises no PropertyChanged and keeps the cached Items.
                If (CObj(Me._tradingDay) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not Me._tradingDay.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(Me._tradingDay) IsNot Nothing)) Then
                    Me._tradingDay = value
                    Me.OnPropertyChanged("TradingDay")
                    ' Clearing the cache makes the next Items read rebuild from the current field
                    ' values.
                    Me._items = Nothing
                End If

            End Set
        End Property

#End Region

#Region " EntityId "

        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Private _entityId As Long

        ''' <remarks>Type: <see cref="System.Int64"/></remarks>
        Public Overridable Property EntityId() As Long
            Get
                Return Me._entityId
            End Get
            Set(ByVal value As Long)
                If (CObj(Me._entityId) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not Me._entityId.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(Me._entityId) IsNot Nothing)) Then
                    Me._entityId = value
                    Me.OnPropertyChanged("EntityId")
                    Me._items = Nothing
                End If

            End Set
        End Property

#End Region

#Region " EmployeeId "

        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Private _employeeId As Integer

        ''' <remarks>Type: <see cref="System.Int32"/></remarks>
        Public Overridable Property EmployeeId() As Integer
            Get
                Return Me._employeeId
            End Get
            Set(ByVal value As Integer)
                If (CObj(Me._employeeId) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not Me._employeeId.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(Me._employeeId) IsNot Nothing)) Then
                    Me._employeeId = value
                    Me.OnPropertyChanged("EmployeeId")
                    Me._items = Nothing
                End If

            End Set
        End Property

#End Region

#Region " JobId "

        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Private _jobId As Integer

        ''' <remarks>Type: <see cref="System.Int32"/></remarks>
        Public Overridable Property JobId() As Integer
            Get
                Return Me._jobId
            End Get
            Set(ByVal value As Integer)
                If (CObj(Me._jobId) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not Me._jobId.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(Me._jobId) IsNot Nothing)) Then
                    Me._jobId = value
                    Me.OnPropertyChanged("JobId")
                    Me._items = Nothing
                End If

            End Set
        End Property

#End Region

#Region " JobPayRate "

        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Private _jobPayRate As Decimal

        ''' <summary>
        ''' Rate of pay for the Employee for the Job
        ''' </summary>
        ''' <remarks>Type: <see cref="System.Decimal"/></remarks>
        Public Overridable Property JobPayRate() As Decimal
            Get
                Return Me._jobPayRate
            End Get
            Set(ByVal value As Decimal)
                If (CObj(Me._jobPayRate) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not Me._jobPayRate.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(Me._jobPayRate) IsNot Nothing)) Then
                    Me._jobPayRate = value
                    Me.OnPropertyChanged("JobPayRate")
                    Me._items = Nothing
                End If

            End Set
        End Property

#End Region

#Region " SalaryPay "

        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Private _salaryPay As Decimal

        ''' <summary>
        ''' the calculated salary or wages
        ''' </summary>
        ''' <remarks>Type: <see cref="System.Decimal"/></remarks>
        Public Overridable Property SalaryPay() As Decimal
            Get
                Return Me._salaryPay
            End Get
            Set(ByVal value As Decimal)
                If (CObj(Me._salaryPay) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not Me._salaryPay.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(Me._salaryPay) IsNot Nothing)) Then
                    Me._salaryPay = value
                    Me.OnPropertyChanged("SalaryPay")
                    Me._items = Nothing
                End If

            End Set
        End Property

#End Region

#End Region

        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Private Shared _empty As LabourPay
        Private _items As Dictionary(Of String, Object)

#Region " Constructors "

        ''' <summary>
        ''' Sets up a new, blank instance.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Fields are assigned directly, so no PropertyChanged is raised and Items is built on
        ''' first read.
        ''' </summary>
        Public Sub New(tradingDay As DateTime, entityId As Long, employeeId As Integer, jobId As Integer, jobPayRate As Decimal, salaryPay As Decimal, tradingDayRange As DateRange)
            MyBase.New()
            _tradingDay = tradingDay
            _entityId = entityId
            _employeeId = employeeId
            _jobId = jobId
            _jobPayRate = jobPayRate
            _salaryPay = salaryPay
            _tradingDayRange = tradingDayRange
        End Sub

        ''' <summary>
        ''' Constructor. Loads the object with data from the current row of the <paramref name="reader">DataReader</paramref>, and closes it when done.
        ''' </summary>
        ''' <param name="reader">The <see cref="IDataReader">IDataReader</see> to load from.</param>
        Public Sub New(ByVal reader As IDataReader)
            Me.New(reader, True)
        End Sub

        ''' <summary>
        ''' Constructor. Loads the object with data from the current row of the <paramref name="reader">DataReader</paramref>, and optionally closes it when done.
        ''' </summary>
        ''' <param name="reader">The <see cref="IDataReader">IDataReader</see> to load from.</param>
        ''' <param name="closeAfterRead"><b>True</b> to close the datareader after loading it's data, <b>false</b> to keep it open.</param>
        Public Sub New(ByVal reader As IDataReader, ByVal closeAfterRead As Boolean)
            MyBase.New()
            ' The defaults here are the same values Empty holds, so a field left at its default
            ' compares equal to Empty. TradingDayRange is not read from the reader and stays
            ' Nothing.
            Me._tradingDay = DataHelper.TryGetValueFromReader(Of DateTime)(reader, "TradingDay", MxConstants.DATETIME_NULL)
            Me._entityId = DataHelper.TryGetValueFromReader(Of Long)(reader, "EntityId", Long.MinValue)
            Me._employeeId = DataHelper.TryGetValueFromReader(Of Integer)(reader, "EmployeeId", Integer.MinValue)
            Me._jobId = DataHelper.TryGetValueFromReader(Of Integer)(reader, "JobId", Integer.MinValue)
            Me._jobPayRate = DataHelper.TryGetValueFromReader(Of Decimal)(reader, "JobPayRate", Decimal.MinValue)
            Me._salaryPay = DataHelper.TryGetValueFromReader(Of Decimal)(reader, "SalaryPay", Decimal.MinValue)
            ' The single-argument constructor always passes True, so a reader given to it cannot
            ' be advanced to further rows afterwards.
            If closeAfterRead Then reader.Close()
        End Sub

        ''' <summary>
        ''' Constructor. Loads the object with the values from <paramref name="dictionary">dictionary</paramref> if the key matches a column name.
        ''' </summary>
        ''' <param name="dictionary">An <see cref="IDictionary">IDictionary</see> to load from.</param>
        Public Sub New(ByVal dictionary As IDictionary)
            MyBase.New()
            Me._tradingDay = DataHelper.TryGetValueFromDictionary(Of DateTime)(dictionary, "TradingDay", MxConstants.DATETIME_NULL)
            Me._entityId = DataHelper.TryGetValueFromDictionary(Of Long)(dictionary, "EntityId", Long.MinValue)
            Me._employeeId = DataHelper.TryGetValueFromDictionary(Of Integer)(dictionary, "EmployeeId", Integer.MinValue)
            Me._jobId = DataHelper.TryGetValueFromDictionary(Of Integer)(dictionary, "JobId", Integer.MinValue)
            Me._jobPayRate = DataHelper.TryGetValueFromDictionary(Of Decimal)(dictionary, "JobPayRate", Decimal.MinValue)
            Me._salaryPay = DataHelper.TryGetValueFromDictionary(Of Decimal)(dictionary, "SalaryPay", Decimal.MinValue)
            Me._tradingDayRange = DataHelper.TryGetValueFromDictionary(Of DateRange)(dictionary, "TradingDayRange", Nothing)

        End Sub

        ''' <summary>
        ''' Copying goes through the property setters, so PropertyChanged is raised for each value
        ''' that differs from the blank defaults. Pay allocations are not copied, and the new
        ''' instance starts with an empty collection. Passing Nothing throws a
        ''' NullReferenceException.
        ''' </summary>
        Public Sub New(source As LabourPay)
            MyBase.New()
            Me.TradingDay = source.TradingDay
            Me.EntityId = source.EntityId
            Me.EmployeeId = source.EmployeeId
            Me.JobId = source.JobId
            Me.JobPayRate = source.JobPayRate
            Me.SalaryPay = source.SalaryPay
            Me.TradingDayRange = source.TradingDayRange
        End Sub

        ''' <summary>
        ''' all the entity properties on this entity as a Dictionary
        ''' </summary>
        <XmlIgnore()>
        Public Overrides ReadOnly Property Items() As Dictionary(Of String, Object)
            Get
                ' Built once and reused until a setter clears it. A caller still holding a
                ' previously returned dictionary keeps the old values after a change.
                If _items Is Nothing Then
                    _items = New Dictionary(Of String, Object)
                    _items.Add("TradingDay", Me._tradingDay)
                    _items.Add("EntityId", Me._entityId)
                    _items.Add("EmployeeId", Me._employeeId)
                    _items.Add("JobId", Me._jobId)
                    _items.Add("JobPayRate", Me._jobPayRate)
                    _items.Add("SalaryPay", Me._salaryPay)
                    _items.Add("TradingDayRange", Me._tradingDayRange)

                End If
                Return _items
            End Get
        End Property

#End Region

        ''' <summary>
        ''' An empty entity, useful for comparing to values on another entity.
        ''' </summary>
        Public Shared ReadOnly Property Empty() As LabourPay
            Get
                ' Created on first use, after which the same instance is returned on every call.
                ' Any change made through it is seen by every later comparison.
                If _empty Is Nothing Then
                    _empty = New LabourPay()
                    With _empty
                        .TradingDay = MxConstants.DATETIME_NULL
                        .EntityId = Long.MinValue
                        .EmployeeId = Integer.MinValue
                        .JobId = Integer.MinValue
                        .JobPayRate = Decimal.MinValue
                        .SalaryPay = Decimal.MinValue
                        .TradingDayRange = Nothing
                    End With
                End If
                Return _empty
            End Get
        End Property

        ''' <summary>
        ''' All columns as a formatted string.
        ''' </summary>
        ''' <returns>This object as a string.</returns>
        Public Overrides Function ToString() As String
            Dim returnValue As New StringBuilder
            returnValue.Append("[LabourPay:")
            ' Any value that is Nothing prints as null.
            returnValue.AppendFormat(" {0}='{1:}'", "TradingDay", If(Me.Items("TradingDay"), "null"))
            returnValue.AppendFormat(" {0}='{1:}'", "EntityId", If(Me.Items("EntityId"), "null"))
            returnValue.AppendFormat(" {0}='{1:}'", "EmployeeId", If(Me.Items("EmployeeId"), "null"))
            returnValue.AppendFormat(" {0}='{1:}'", "JobId", If(Me.Items("JobId"), "null"))
            returnValue.AppendFormat(" {0}='{1:}'", "JobPayRate", If(Me.Items("JobPayRate"), "null"))
            returnValue.AppendFormat(" {0}='{1:}'", "SalaryPay", If(Me.Items("SalaryPay"), "null"))
            returnValue.AppendFormat(" {0}='{1:}'", "TradingDayRange", If(Me.Items("TradingDayRange"), "null"))
            returnValue.Append("]")
            Return returnValue.ToString
        End Function

        ''' <summary>
        ''' A collection of elements of type PropertyInfoDescriptor
        ''' </summary>
        ''' <returns>
        ''' A collection of elements of type PropertyInfoDescriptor
        ''' for a schema compliant datareader
        ''' </returns>
        ''' <remarks>
        ''' to be used to loop through columns in the reader
        ''' for dynamically populated columns in a select *
        ''' </remarks>
        Public Shared Function PropertyInformation() As RENVATEC.Utilities.PropertyInfoCollection
            Dim info As New RENVATEC.Utilities.PropertyInfoCollection
            Dim entityType As Type = GetType(LabourPay)
            info.Add(entityType.GetProperty("TradingDay"))
            info.Add(entityType.GetProperty("EntityId"))
            info.Add(entityType.GetProperty("EmployeeId"))
            info.Add(entityType.GetProperty("JobId"))
            info.Add(entityType.GetProperty("JobPayRate"))
            info.Add(entityType.GetProperty("SalaryPay"))
            info.Add(entityType.GetProperty("TradingDayRange"))

            Return info
        End Function

        ''' <summary>
        ''' A collection of elements of type PropertyInfoDescriptor
        ''' </summary>
        ''' <returns>
        ''' A collection of elements of type PropertyInfoDescriptor
        ''' for a schema compliant datareader
        ''' </returns>
        ''' <remarks>
        ''' to be used to loop through columns in the reader
        ''' for dynamically populated columns in a select *
        ''' </remarks>
        Public Shared Function ReaderPropertyInformation() As RENVATEC.Utilities.PropertyInfoCollection
            ' TradingDayRange is left out because the reader constructor does not load it.
            Dim info As New RENVATEC.Utilities.PropertyInfoCollection
            Dim entityType As Type = GetType(LabourPay)
            info.Add(entityType.GetProperty("TradingDay"))
            info.Add(entityType.GetProperty("EntityId"))
            info.Add(entityType.GetProperty("EmployeeId"))
            info.Add(entityType.GetProperty("JobId"))
            info.Add(entityType.GetProperty("JobPayRate"))
            info.Add(entityType.GetProperty("SalaryPay"))

            Return info
        End Function

        ''' <summary>
        ''' Identifies the row by trading day, entity, employee and job only; pay rate and salary
        ''' are not part of it. Values are formatted with the current culture. Entity 12, employee
        ''' 345 and job 7 give "|&lt;trading day&gt;|12|345|7".
        ''' </summary>
        Public ReadOnly Property Key() As String
            Get
                Dim returnvalue As New StringBuilder

                returnvalue.AppendFormat("|{0}", Me.TradingDay)
                returnvalue.AppendFormat("|{0}", Me.EntityId)
                returnvalue.AppendFormat("|{0}", Me.EmployeeId)
                returnvalue.AppendFormat("|{0}", Me.JobId)

                Return returnvalue.ToString
            End Get
        End Property

#Region " Pay Allocations "

        Private _shifts As New AttendShiftList
        Private _payAllocations As New PayAllocationCollection

        Public ReadOnly Property PayAllocations() As PayAllocationCollection
            Get
                Return _payAllocations
            End Get
        End Property

        Public Function GetDistinctShifts() As AttendShiftList
            Return PayAllocations.FindDistinctShifts
        End Function

        ''' <summary>
        ''' the total hours for both scheduled  and actuals;
        ''' using the properties <see cref="PayAllocation.Hours"></see>
        ''' </summary>
        ''' <value>double value in hours</value>
        Public ReadOnly Property TotalHours() As Double
            Get
                Return PayAllocations.TotalHours()
            End Get
        End Property

        ''' <summary>
        ''' retrieve the actual hours(non-scheduled) for a given category
        ''' </summary>
        ''' <remarks>
        ''' <p>For the value of <see cref="PayAllocation.Hours"></see></p>
        ''' </remarks>
        Default Public ReadOnly Property TotalActualHours(ByVal category As LabourPayCategory) As Double
            Get
                ' Default property, so indexing an instance by category returns that category's
                ' non-scheduled hours.
                Return PayAllocations.TotalHours(False, category)
            End Get
        End Property

        ''' <summary>
        ''' retrieve the Scheduled hours for a given category
        ''' </summary>
        Public ReadOnly Property TotalScheduledHours(ByVal category As LabourPayCategory) As Double
            Get
                Return PayAllocations.TotalHours(True, category)
            End Get
        End Property

        ''' <summary>
        ''' Add hours to the pay allocations for the given category.
        ''' </summary>
        ''' <param name="category">the labour cost category for these hours</param>
        ''' <param name="contributingSpan">the timespan</param>
        ''' <param name="hours">the amount of hours to bill</param>
        ''' <param name="penaltyRate">the penalty to apply to the JobPayRate to increase the pay for these hours</param>
        ''' <param name="start">the start date time of the contributing span corresponding to these hours</param>
        Public Sub AddHours(ByVal category As LabourPayCategory, ByVal contributingSpan As LabourTimeSpan, ByVal hours As Double, ByVal penaltyRate As Decimal, ByVal start As Date)

            ' This runs before either check, so a refused call still leaves the category
            ' allocation in place and the span linked to it. A newly created allocation stays at
            ' zero hours.
            Dim payCategory As PayAllocation = Me.AddPayAllocationIfNotExists(category, contributingSpan, start)

            ' Scheduled versus actual is decided solely by the span's type. Here it only selects
            ' which total the error messages report.
            Dim isScheduled As Boolean = TypeOf (contributingSpan) Is ScheduledShift

            ' Once the span reports all hours allocated, any positive amount is refused. Zero or
            ' negative hours still pass this check.
            If (contributingSpan.AllAllocated AndAlso hours > 0) Then
                Throw New ShiftHoursAllocatedException(String.Format("Cannot allocate more hours in a labour time span as all hours have already been allocated. NetPayHours: {0}, HoursAllocated: {1}", contributingSpan.NetPayHours, Me.PayAllocations.TotalHours(isScheduled)))
            End If

            ' The hours already allocated plus this call's are compared with NetPayHours, both
            ' rounded to five decimals so binary noise cannot refuse an exact fit. For example
            ' 7.6000000000001 against 7.6 passes, while 7.60001 against 7.6 is refused.
            If (Math.Round(contributingSpan.HoursAllocated + hours, 5) > Math.Round(contributingSpan.NetPayHours, 5)) Then
                Throw New ShiftHoursAllocatedException(String.Format("Cannot allocate more hours  in a labour time span as the new total would exceed NetPayhours.NetPayHours: {0}, NewAmount: {1}, HoursAllocated: {2}", contributingSpan.NetPayHours, hours, Me.PayAllocations.TotalHours(isScheduled)))
            End If

            Dim absence As EmployeeAbsence = TryCast(contributingSpan, EmployeeAbsence)

            ' This is a fresh allocation for the span's own list, separate from the category
            ' allocation above. Hours therefore starts at zero and ends equal to this call's
            ' hours.
            Dim candidate = CreateCandidate(category, contributingSpan, start)

            candidate.Hours += hours
            candidate.PenaltyRate = penaltyRate
            ' Only absence spans carry a reason. For other spans the candidate keeps its default,
            ' and that default is copied onto the category allocation below.
            If (absence IsNot Nothing) Then
                candidate.AbsenceReasonID = absence.AbsenceReasonID
            End If

            ' The span's list keeps its first entry for a given key. A later candidate with the
            ' same key is not added, and its hours are not merged into that entry.
            If (Not contributingSpan.PayAllocations.Contains(candidate.Key)) Then
                contributingSpan.PayAllocations.Add(candidate)
            End If

            ' Added to the span's running total whether or not the candidate was stored in the
            ' span's list.
            contributingSpan.HoursAllocated += hours

            ' The category allocation accumulates hours across calls, but the penalty rate and
            ' absence reason are overwritten by the latest call. Adding 4 hours at 1.5 and then 2
            ' hours at 2.0 leaves 6 hours at 2.0.
            payCategory.Hours += hours
            payCategory.PenaltyRate = penaltyRate
            payCategory.AbsenceReasonID = candidate.AbsenceReasonID

        End Sub

        Public ReadOnly Property TotalHours(scheduledHours As Boolean, ByVal category As LabourPayCategory) As Double
            Get
                Return PayAllocations.TotalHours(scheduledHours, category)
            End Get
        End Property

        ''' <summary>
        ''' conditionally adds a pay allocation based upon if one already exists
        ''' </summary>
        ''' <returns>Newly created or existing paycategory for the labour paycategory</returns>
        Private Function AddPayAllocationIfNotExists(ByVal category As LabourPayCategory, ByVal labourSpan As LabourTimeSpan, ByVal startTime As Date) As PayAllocation
            ' An existing allocation with the same key is reused and keeps its hours and rate.
            ' Only a new one is reset to zero hours and zero penalty rate before being added.
            Dim candidate As PayAllocation = CreateCandidate(category, labourSpan, startTime)
            If Not PayAllocations.Contains(candidate.Key) Then
                candidate.PenaltyRate = 0
                candidate.Hours = 0
                candidate.StartTime = startTime
                Me.PayAllocations.Add(candidate)
            Else
                candidate = Me.PayAllocations.Item(candidate.Key)
            End If

            ' A span is linked to the allocation once, however many times hours are added from it.
            If (Not candidate.LabourTimeSpans.Contains(labourSpan)) Then
                candidate.LabourTimeSpans.Add(labourSpan)
            End If

            Return candidate
        End Function

        Private Function CreateCandidate(ByVal category As LabourPayCategory, ByVal labourSpan As LabourTimeSpan, ByVal startTime As Date) As PayAllocation
            ' Identity fields are taken from this LabourPay at creation time. Changing TradingDay
            ' or the ids later does not update allocations already created.
            Return New PayAllocation() With { _
            .EntityID = Me.EntityId, _
            .TradingDay = Me.TradingDay, _
            .JobID = Me.JobId, _
            .EmployeeID = Me.EmployeeId, _
            .LabourPayCategoryID = category, _
            .IsScheduled = TypeOf labourSpan Is ScheduledShift, _
            .StartTime = startTime _
                }

        End Function

        Public Function GetPayAllocationCollection() As ReadOnlyPayAllocationCollection
            Return Me._payAllocations.ToReadOnly()
        End Function

#End Region

#Region "Trading Day Range"
        Dim _tradingDayRange As DateRange

        Public Property TradingDayRange() As DateRange
            Get
                Return Me._tradingDayRange
            End Get
            Set(value As DateRange)
                Me._tradingDayRange = value

            End Set
        End Property

#End Region
    End Class

End Namespace
