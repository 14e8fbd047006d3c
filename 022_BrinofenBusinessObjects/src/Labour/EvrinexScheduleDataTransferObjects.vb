' Holds pay allocation records for labour: each allocation carries ten data values plus optional
' time spans, a paid date range and unpaid break ranges, and the file can total hours and cost
' across them. PayAllocationCollection keys each allocation by its composite Key, rejects
' duplicates in AddRange, and sums hours by scheduled flag and category or sums each item's
' CalculateCost. Every data setter on PayAllocation compares the old and new values; on a change
' it calls OnPropertyChanged and drops the cached Items dictionary, which ToString reads and which
' is rebuilt on the next read. ToReadOnly turns each item into a ReadOnlyPayAllocation, whose data
' setters throw, and wraps them in a ReadOnlyPayAllocationCollection. Both collections can expose
' their items through MxBusinessObjectDataReader, using the reflected property list from
' PropertyInformation. EvrinexReportingServiceHelper simply pairs an entity name with a
' FullUserList.
Imports Brinofen.BusinessObjects.Labour
Imports System.Text
Imports RENVATEC.Utilities
Imports Brinofen.Common.Data

Namespace Labour

    ''' <summary>
    ''' Contains information requred to report on an entitys staff
    ''' </summary>
    Public Class EvrinexReportingServiceHelper

#Region "Properties"

        ''' <summary>
        ''' The name starts empty and the user list is created with the helper, so both getters
        ''' return a value unless a caller assigns Nothing.
        ''' </summary>
        Private _entityName As String = ""
        Private _userList As New FullUserList()

        ''' <summary>
        ''' Contains the name of the entity
        ''' </summary>
        Public Property EntityName() As String
            Get
                Return _entityName
            End Get
            Set(ByVal value As String)
                _entityName = value
            End Set
        End Property

        ''' <summary>
        ''' Contains a list of all the enitty's opertaors
        ''' </summary>
        Public Property UserList() As FullUserList
            Get
                Return _userList
            End Get
            Set(ByVal value As FullUserList)
                _userList = value
            End Set
        End Property

#End Region

    End Class

    ''' <summary>
    ''' A collection of pay allocations
    ''' </summary>
    <Serializable()> _
    Public Class PayAllocationCollection
        Inherits System.Collections.ObjectModel.KeyedCollection(Of String, PayAllocation)

#Region " Methods "


        ''' <summary>
        ''' Returns a full list of shifts for a roster period
        ''' </summary>
        ''' <returns></returns>
        Public Function FindDistinctShifts() As AttendShiftList
            ' Walks every span of every allocation in collection order and keeps only the spans
            ' that are AttendShift instances; a shift found under several allocations is added
            ' once, as judged by the list's Contains, so the result keeps first-seen order.
            Dim shiftList As New AttendShiftList()

            Dim current As PayAllocation
            For Each current In Items

                Dim span As LabourTimeSpan
                For Each span In current.LabourTimeSpans
                    ' TryCast gives Nothing for any LabourTimeSpan that is not an AttendShift, and
                    ' those spans are skipped.
                    Dim shift As AttendShift = TryCast(span, AttendShift)
                    If Not shift Is Nothing Then
                        If Not shiftList.Contains(shift) Then
                            shiftList.Add(shift)

                        End If
                    End If
                Next
            Next

            Return shiftList
        End Function

        Overloads Function TotalHours() As Double

            ' Sums Hours for every allocation, scheduled and actual alike, with no deduction for
            ' unpaid breaks; an empty collection gives 0.
            Dim total As Double = 0
            Dim current As PayAllocation
            For Each current In Items
                total = total + current.Hours
            Next
            Return total
        End Function


        ''' <summary>
        ''' The four Total properties only choose the flags passed to the TotalHours overloads.
        ''' Example: scheduled 8 h in category A, actual 7.5 h in A and scheduled 4 h in B give
        ''' TotalScheduledHours 12, TotalActualHours 7.5 and TotalScheduledHours(B) 4.
        ''' </summary>
        Overloads ReadOnly Property TotalScheduledHours() As Double
            Get
                Return TotalHours(True)
            End Get
        End Property

        Overloads ReadOnly Property TotalActualHours() As Double
            Get
                Return TotalHours(False)
            End Get
        End Property

        Overloads ReadOnly Property TotalScheduledHours(ByVal category As LabourPayCategory) As Double
            Get
                Return TotalHours(True, category)
            End Get
        End Property
        Overloads ReadOnly Property TotalActualHours(ByVal category As LabourPayCategory) As Double
            Get
                Return TotalHours(False, category)
            End Get
        End Property

        ''' <summary>
        ''' Gets the total hours for the defined collection as a whole
        ''' </summary>
        ''' <returns>Double</returns>
        ''' <remarks></remarks>
        Overloads Function TotalHours(ByVal scheduledHours As Boolean, ByVal category As LabourPayCategory) As Double

            ' An allocation counts only when both its category and its scheduled flag match; when
            ' nothing matches the result is 0.
            Dim total As Double = 0
            Dim current As PayAllocation
            For Each current In Items
                If current.LabourPayCategoryID = category AndAlso current.IsScheduled = scheduledHours Then
                    total = total + current.Hours
                End If
            Next
            Return total
        End Function

        ''' <summary>
        ''' Gets the distinct pay categories of the scheduled or actual allocations
        ''' </summary>
        ''' <returns>ArrayList</returns>
        ''' <remarks></remarks>
        ReadOnly Property PayCategories(ByVal findScheduled As Boolean) As ArrayList
            Get
                ' Collects the category of each allocation whose IsScheduled equals findScheduled,
                ' in first-seen order; ArrayList.Contains compares the boxed values with Equals,
                ' so a category shared by several allocations appears once. The list is rebuilt on
                ' every read.
                Dim categories As New ArrayList()

                Dim current As PayAllocation
                For Each current In Items
                    If current.IsScheduled = findScheduled Then
                        If Not categories.Contains(current.LabourPayCategoryID) Then
                            categories.Add(current.LabourPayCategoryID)
                        End If

                    End If

                Next
                Return categories
            End Get
        End Property


        Overloads Function TotalHours(ByVal scheduledHours As Boolean) As Double

            ' Filters on the scheduled flag alone and adds the hours of all categories.
            Dim total As Double = 0
            Dim current As PayAllocation
            For Each current In Items
                If current.IsScheduled = scheduledHours Then
                    total = total + current.Hours
                End If
            Next
            Return total
        End Function

        ''' <summary>
        ''' Calculates the total cost of the allocation
        ''' </summary>
        ''' <returns>Double</returns>
        ''' <remarks></remarks>
        Public Function CalculateCost(ByVal jobPayRate As Decimal) As Double

            ' Adds the single-argument CalculateCost of each allocation, so every unpaid break is
            ' taken off that allocation's Hours before the rate and penalty are applied.
            Dim total As Double = 0
            Dim current As PayAllocation
            For Each current In Items
                total += current.CalculateCost(jobPayRate)
            Next
            Return total
        End Function

#End Region


#Region " Constructors "

        ''' <summary>
        ''' Creates an instance of a collection of pay allocations used on labour records
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()
            MyBase.New()
        End Sub

#End Region


#Region " Base class overrides "

        ''' <summary>
        ''' KeyedCollection calls this on insert and on replace, so the Key value at that moment is
        ''' what Contains(key), Item(key) and duplicate detection use; changing a keyed property of
        ''' an item already in the collection does not re-key it.
        ''' </summary>
        Protected Overrides Function GetKeyForItem(ByVal item As PayAllocation) As String
            Return item.Key
        End Function

        Function CreateReader() As MxBusinessObjectDataReader(Of PayAllocation)
            ' Exposes the live collection through the reader, with columns taken from
            ' ReaderPropertyInformation.
            Return New MxBusinessObjectDataReader(Of PayAllocation)(Me, PayAllocation.ReaderPropertyInformation())
        End Function

        Public Sub AddRange(ByVal rangeToAdd As IList(Of PayAllocation))
            Dim current As PayAllocation
            ' An item whose key is already present is skipped silently, whether the key came from
            ' earlier contents or from an earlier entry of rangeToAdd; a plain Add of such an item
            ' would throw ArgumentException.
            For Each current In rangeToAdd
                'duplicates are not allowed 
                If Not Contains(current.Key) Then
                    Add(current)
                End If
            Next
        End Sub

        Public Sub TryGetValue(ByVal key As String, ByRef value As PayAllocation, Optional ByVal defaultValue As PayAllocation = Nothing)
            ' Puts the keyed item in value, or defaultValue (Nothing unless given) when the key is
            ' absent, so the caller never gets the KeyNotFoundException that Item(key) raises.
            If Contains(key) Then
                value = MyBase.Item(key)
            Else
                value = defaultValue
            End If
        End Sub


        ''' <summary>
        ''' Changes the value of an item
        ''' </summary>
        ''' <param name="index"></param>
        ''' <param name="item"></param>
        ''' <remarks></remarks>
        Public Overloads Sub ChangeItem(ByVal index As Integer, ByVal item As PayAllocation)
            ' SetItem replaces the item at index and moves the key lookup to the new item's key;
            ' an index outside 0 to Count-1 throws ArgumentOutOfRangeException, and a key already
            ' held by another item throws ArgumentException.
            SetItem(index, item)
        End Sub


        ''' <summary>
        ''' Changes the value of an item 
        ''' </summary>
        ''' <param name="item"></param>
        ''' <remarks></remarks>
        Public Overloads Sub ChangeItem(ByVal item As PayAllocation)
            ' The position comes from IndexOf, so the item must already be in the list by its
            ' equality; otherwise the index is -1 and SetItem throws.
            Dim index As Integer = Items.IndexOf(item)
            SetItem(index, item)
        End Sub

#End Region

#Region "Convenience methods"

        ''' <summary>
        ''' Retrieves a readonly collection of PayAllocation items.
        ''' PayAllocation editing is prevented.
        ''' </summary>
        ''' <returns></returns>
        Public Function ToReadOnly() As ReadOnlyPayAllocationCollection
            ' Builds a new list of read-only copies, so the result does not follow later adds,
            ' removes or edits on this collection, and its items reject property sets.
            Dim list As New List(Of ReadOnlyPayAllocation)
            For Each current As PayAllocation In Me
                list.Add(current.ToReadOnly())
            Next

            Return New ReadOnlyPayAllocationCollection(list)
        End Function

        Function Copy() As PayAllocationCollection
            ' Each item is rebuilt by the copy constructor, which takes the ten data properties
            ' but not the spans, date ranges or Info; the keys match the originals because every
            ' keyed property is copied.
            Dim copyList As New PayAllocationCollection()
            For Each current As PayAllocation In Me
                copyList.Add(New PayAllocation(current))
            Next
            Return copyList
        End Function



#End Region

    End Class

    ''' <summary>
    ''' Determines the relationship between attendance/request and pay categories
    '''   for transfering to MX
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    Public Class PayAllocation
        Inherits Brinofen.Common.Domain.EntityBase

#Region "Fields"

        ''' <summary>
        ''' These four fields are left out of Items, Key, ToString and PropertyInformation, so they
        ''' play no part in keying, readers or change tracking; their getters create empty instances
        ''' on first read, so callers never get Nothing from them.
        ''' </summary>
        Private _spans As LabourTimeSpanCollection
        Private _dateRange As DateRange
        Private _unPaidDateRanges As List(Of DateRange)
        Private _info As String

#End Region

#Region " Properties "

        ''' <summary>
        ''' Messages that need to be handled by the client
        ''' </summary>
        Public Property Info() As String
            Get
                Return _info
            End Get
            Set(ByVal value As String)
                _info = value
            End Set
        End Property

        ''' <summary>
        ''' Date range of the paid/unpaid period
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property DateRange() As DateRange
            Get
                ' A Nothing assigned through the setter is replaced on the next read by a new
                ' DateRange.
                If _dateRange Is Nothing Then
                    _dateRange = New DateRange()
                End If
                Return _dateRange
            End Get
            Set(ByVal value As DateRange)
                _dateRange = value
            End Set
        End Property

        ''' <summary>
        ''' Collection of break times
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property UnPaidDateRanges() As List(Of DateRange)
            Get
                If _unPaidDateRanges Is Nothing Then
                    _unPaidDateRanges = New List(Of DateRange)
                End If
                Return _unPaidDateRanges
            End Get
            Set(ByVal value As List(Of DateRange))
                _unPaidDateRanges = value
            End Set
        End Property

        ''' <summary>
        ''' Collection of time spans for the purposes of allocation
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property LabourTimeSpans() As LabourTimeSpanCollection
            Get
                If _spans Is Nothing Then
                    _spans = New LabourTimeSpanCollection()
                End If
                Return _spans
            End Get
            Set(ByVal value As LabourTimeSpanCollection)
                _spans = value
            End Set
        End Property

#End Region


#Region " Methods "

        Public Function CalculateCost(ByVal jobPayRate As Decimal) As Double
            ' Costs the allocation from the Hours field, not from DateRange, less the full length
            ' of every unpaid break, whether or not the break lies inside DateRange. Example:
            ' Hours 8, breaks totalling 30 minutes, rate 20 and penalty 1.5 give (8 - 0.5) * 20 *
            ' 1.5 = 225.
            Return (Hours - CalculateUnPaidBreakLength().TotalHours) * Convert.ToDouble(jobPayRate) * Convert.ToDouble(PenaltyRate)
        End Function
        ''' <summary>
        ''' Calculates the total cost for the period 
        '''   defined by the <paramref name="queryRange"/> in question
        ''' </summary>
        ''' <param name="jobPayRate"></param>
        ''' <param name="queryRange"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function CalculateCost(ByVal jobPayRate As Decimal, ByVal queryRange As DateRange) As Decimal
            'cost of period dictated by
            'what is given by the roster group in guestion
            Return Convert.ToDecimal(Convert.ToDouble(jobPayRate * PenaltyRate) * CalculateNetLength(queryRange).TotalHours)
        End Function

        Public Function CalculateNetLength() As System.TimeSpan
            ' Gross length of DateRange less the full length of every unpaid break, with no
            ' clipping of the breaks to DateRange.
            Return DateRange.Difference() - CalculateUnPaidBreakLength()
        End Function

        Private Function CalculateUnPaidBreakLength() As System.TimeSpan
            ' Gives zero when UnPaidDateRanges is empty.
            Dim total As New TimeSpan(0)
            Dim current As DateRange
            For Each current In UnPaidDateRanges
                total += current.Difference()
            Next
            Return total
        End Function


        Public Function CalculateNetLength(ByVal queryRange As DateRange) As System.TimeSpan
            ' Paid length of the overlap between DateRange and queryRange, less the unpaid time
            ' inside queryRange; the two-argument CalculateCost multiplies this by jobPayRate *
            ' PenaltyRate. Example: DateRange 09:00-17:00, queryRange 12:00-18:00 and a break
            ' 12:30-13:00 give 5 h - 0.5 h = 4.5 h, which costs 135 at rate 20 and penalty 1.5.
            Return LengthForRange(queryRange) - CalculateUnPaidBreakLength(queryRange)
        End Function

        ''' <summary>
        ''' Calculates the unpaid time taken that intesect with the supplied range
        ''' </summary>
        ''' <param name="queryRange">Range where intersects with the ranges of interest are calculated</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function CalculateUnPaidBreakLength(ByVal queryRange As DateRange) As System.TimeSpan
            Dim total As New TimeSpan(0)
            Dim current As DateRange
            For Each current In UnPaidDateRanges
                ' A break counts only when it overlaps both queryRange and DateRange, and then the
                ' whole of its overlap with queryRange is added, including any part that falls
                ' outside DateRange.
                total += If(current.Intersects(queryRange) AndAlso current.Intersects(DateRange),
                current.GetIntersect(queryRange).Difference(), New TimeSpan(0))

            Next
            Return total
        End Function

        ''' <summary>
        ''' Gets the paid length of the labour pay period
        ''' </summary>
        ''' <param name="queryRange"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function LengthForRange(ByVal queryRange As DateRange) As TimeSpan
            ' When there is no overlap with queryRange the length is zero; GetIntersect is called
            ' only after an overlap is confirmed.
            Return If(DateRange IsNot Nothing AndAlso DateRange.Intersects(queryRange), DateRange.GetIntersect(queryRange).Difference(), New TimeSpan(0))
        End Function


        Public Function ToReadOnly() As ReadOnlyPayAllocation
            ' The ReadOnlyPayAllocation constructor copies only the ten data properties.
            Return New ReadOnlyPayAllocation(Me)
        End Function

#End Region

#Region "Business Object implementation"

        ''' <summary>
        ''' Backing fields for the ten data properties; the debugger hides them so that the
        ''' properties are shown instead.
        ''' </summary>
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
        Private _tradingDay As DateTime
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
        Private _entityID As Int64
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
        Private _employeeID As Int64
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
        Private _jobID As Int32
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
        Private _labourPayCategoryID As LabourPayCategory
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
        Private _isScheduled As Boolean
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
        Private _startTime As DateTime
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
        Private _hours As Double
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
        Private _penaltyRate As Decimal
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
        Private _absenceReasonID As Int32? = Nothing

#End Region

#Region " Properties "

        Overridable Property TradingDay() As DateTime
            Get
                Return _tradingDay
            End Get
            Set(ByVal value As DateTime)
                ' A boxed value type is never Nothing, so only the Equals test decides the
                ' outcome. Assigning an equal value does nothing; a different value is stored,
                ' OnPropertyChanged is called and the Items cache is cleared so it is rebuilt from
                ' the fields. The same guard is used by each setter below.
                If CObj(_tradingDay) Is Nothing AndAlso Not CObj(value) Is Nothing OrElse (Not CObj(value) Is Nothing AndAlso Not _tradingDay.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso Not CObj(_tradingDay) Is Nothing) Then
                    _tradingDay = value
                    OnPropertyChanged("TradingDay")
                    _items = Nothing
                End If
            End Set
        End Property

        Overridable Property EntityID() As Int64
            Get
                Return _entityID
            End Get
            Set(ByVal value As Int64)
                If CObj(_entityID) Is Nothing AndAlso Not CObj(value) Is Nothing OrElse (Not CObj(value) Is Nothing AndAlso Not _entityID.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso Not CObj(_entityID) Is Nothing) Then
                    _entityID = value
                    OnPropertyChanged("EntityID")
                    _items = Nothing
                End If
            End Set
        End Property

        Overridable Property EmployeeID() As Int64
            Get
                Return _employeeID
            End Get
            Set(ByVal value As Int64)
                If CObj(_employeeID) Is Nothing AndAlso Not CObj(value) Is Nothing OrElse (Not CObj(value) Is Nothing AndAlso Not _employeeID.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso Not CObj(_employeeID) Is Nothing) Then
                    _employeeID = value
                    OnPropertyChanged("EmployeeID")
                    _items = Nothing
                End If
            End Set
        End Property

        Overridable Property JobID() As Int32
            Get
                Return _jobID
            End Get
            Set(ByVal value As Int32)
                If CObj(_jobID) Is Nothing AndAlso Not CObj(value) Is Nothing OrElse (Not CObj(value) Is Nothing AndAlso Not _jobID.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso Not CObj(_jobID) Is Nothing) Then
                    _jobID = value
                    OnPropertyChanged("JobID")
                    _items = Nothing
                End If
            End Set
        End Property

        Overridable Property LabourPayCategoryID() As LabourPayCategory
            Get
                Return _labourPayCategoryID
            End Get
            Set(ByVal value As LabourPayCategory)
                If CObj(_labourPayCategoryID) Is Nothing AndAlso Not CObj(value) Is Nothing OrElse (Not CObj(value) Is Nothing AndAlso Not _labourPayCategoryID.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso Not CObj(_labourPayCategoryID) Is Nothing) Then
                    _labourPayCategoryID = value
                    OnPropertyChanged("LabourPayCategoryID")
                    _items = Nothing
                End If
            End Set
        End Property

        Overridable Property IsScheduled() As Boolean
            Get
                Return _isScheduled
            End Get
            Set(ByVal value As Boolean)
                If CObj(_isScheduled) Is Nothing AndAlso Not CObj(value) Is Nothing OrElse (Not CObj(value) Is Nothing AndAlso Not _isScheduled.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso Not CObj(_isScheduled) Is Nothing) Then
                    _isScheduled = value
                    OnPropertyChanged("IsScheduled")
                    _items = Nothing
                End If
            End Set
        End Property

        Overridable Property StartTime() As DateTime
            Get
                Return _startTime
            End Get
            Set(ByVal value As DateTime)
                If CObj(_startTime) Is Nothing AndAlso Not CObj(value) Is Nothing OrElse (Not CObj(value) Is Nothing AndAlso Not _startTime.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso Not CObj(_startTime) Is Nothing) Then
                    _startTime = value
                    OnPropertyChanged("StartTime")
                    _items = Nothing
                End If
            End Set
        End Property

        Overridable Property Hours() As Double
            Get
                Return _hours
            End Get
            Set(ByVal value As Double)
                If CObj(_hours) Is Nothing AndAlso Not CObj(value) Is Nothing OrElse (Not CObj(value) Is Nothing AndAlso Not _hours.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso Not CObj(_hours) Is Nothing) Then
                    _hours = value
                    OnPropertyChanged("Hours")
                    _items = Nothing
                End If
            End Set
        End Property

        Overridable Property PenaltyRate() As Decimal
            Get
                Return _penaltyRate
            End Get
            Set(ByVal value As Decimal)
                If CObj(_penaltyRate) Is Nothing AndAlso Not CObj(value) Is Nothing OrElse (Not CObj(value) Is Nothing AndAlso Not _penaltyRate.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso Not CObj(_penaltyRate) Is Nothing) Then
                    _penaltyRate = value
                    OnPropertyChanged("PenaltyRate")
                    _items = Nothing
                End If
            End Set
        End Property

        Overridable Property AbsenceReasonID() As Int32?
            Get
                Return _absenceReasonID
            End Get
            Set(ByVal value As Int32?)
                ' For the nullable field, a change means a value appearing, a value differing or a
                ' value being removed; Nothing over Nothing, or an equal value, leaves the field,
                ' the notification and the cache untouched.
                If (Not _absenceReasonID.HasValue AndAlso value.HasValue) OrElse (_absenceReasonID.HasValue AndAlso _absenceReasonID.Value <> value) OrElse (_absenceReasonID.HasValue AndAlso Not value.HasValue) Then
                    _absenceReasonID = value
                    OnPropertyChanged("AbsenceReasonID")
                    _items = Nothing
                End If
            End Set
        End Property

#End Region

#Region " Constructors "

        ''' <summary>
        ''' Leaves every field at its type default and the Items cache unbuilt.
        ''' </summary>
        Sub New()

        End Sub

        Sub New( _
        tradingDay As DateTime, _
        entityID As Int64, _
        employeeID As Int64, _
        jobID As Int32, _
        labourPayCategoryID As LabourPayCategory, _
        isScheduled As Boolean, _
        startTime As DateTime, _
        hours As Double, _
        penaltyRate As Decimal, _
        absenceReasonID As Int32?)
            ' Assigns the fields directly, so no OnPropertyChanged call is made during
            ' construction.
            _tradingDay = tradingDay
            _entityID = entityID
            _employeeID = employeeID
            _jobID = jobID
            _labourPayCategoryID = labourPayCategoryID
            _isScheduled = isScheduled
            _startTime = startTime
            _hours = hours
            _penaltyRate = penaltyRate
            _absenceReasonID = absenceReasonID
        End Sub


        ''' <summary>
        ''' Constructor which takes a dictionary
        ''' </summary>
        ''' <param name="dictionary"></param>
        ''' <remarks></remarks>
        Sub New(ByVal dictionary As IDictionary)

            'the properties on base are cool to go

            _tradingDay = DataHelper.TryGetValueFromDictionary(Of DateTime)(dictionary, "TradingDay", MxConstants.DATETIME_NULL)
            ' The fallbacks passed here are the same sentinels that Empty assigns: MinValue for
            ' the numbers, DATETIME_NULL for the dates, and the type default for the category and
            ' for IsScheduled (False).
            _entityID = DataHelper.TryGetValueFromDictionary(Of Int64)(dictionary, "EntityID", Int64.MinValue)
            _employeeID = DataHelper.TryGetValueFromDictionary(Of Int64)(dictionary, "EmployeeID", Int64.MinValue)
            _jobID = DataHelper.TryGetValueFromDictionary(Of Int32)(dictionary, "JobID", Int32.MinValue)
            _labourPayCategoryID = DataHelper.TryGetValueFromDictionary(Of LabourPayCategory)(dictionary, "LabourPayCategoryID", Nothing)
            _isScheduled = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "IsScheduled", Nothing)
            _startTime = DataHelper.TryGetValueFromDictionary(Of DateTime)(dictionary, "StartTime", MxConstants.DATETIME_NULL)
            _hours = DataHelper.TryGetValueFromDictionary(Of Double)(dictionary, "Hours", Double.MinValue)
            _penaltyRate = DataHelper.TryGetValueFromDictionary(Of Decimal)(dictionary, "PenaltyRate", Decimal.MinValue)
            _absenceReasonID = DataHelper.TryGetValueFromDictionary(Of Int32?)(dictionary, "AbsenceReasonID", Nothing)

        End Sub

        Sub New(ByVal source As PayAllocation)
            ' Goes through the setters, so each value that differs from the default calls
            ' OnPropertyChanged; only the ten data properties are copied, and the spans,
            ' DateRange, UnPaidDateRanges and Info stay unset.
            Me.TradingDay = source.TradingDay
            Me.EntityID = source.EntityID
            Me.EmployeeID = source.EmployeeID
            Me.JobID = source.JobID
            Me.LabourPayCategoryID = source.LabourPayCategoryID
            Me.IsScheduled = source.IsScheduled
            Me.StartTime = source.StartTime
            Me.Hours = source.Hours
            Me.PenaltyRate = source.PenaltyRate
            Me.AbsenceReasonID = source.AbsenceReasonID
        End Sub

#End Region

#Region "Common Methods "

        ''' <summary>
        ''' Cache of the field values, keyed by property name; it is built on the first read of
        ''' Items and dropped by every setter that changes a value.
        ''' </summary>
        Private _items As Dictionary(Of String, Object)

        <System.Xml.Serialization.XmlIgnore()> _
        Public Overrides ReadOnly Property Items() As Dictionary(Of String, Object)
            Get
                ' Values are boxed when the dictionary is built, so it is a snapshot until the
                ' next change clears it.
                If _items Is Nothing Then
                    _items = New Dictionary(Of String, Object)
                    _items.Add("TradingDay", _tradingDay)
                    _items.Add("EntityID", _entityID)
                    _items.Add("EmployeeID", _employeeID)
                    _items.Add("JobID", _jobID)
                    _items.Add("LabourPayCategoryID", _labourPayCategoryID)
                    _items.Add("IsScheduled", _isScheduled)
                    _items.Add("StartTime", _startTime)
                    _items.Add("Hours", _hours)
                    _items.Add("PenaltyRate", _penaltyRate)
                    _items.Add("AbsenceReasonID", _absenceReasonID)

                End If
                Return _items
            End Get
        End Property

        <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
        Private Shared _empty As PayAllocation
        ''' <summary>
        ''' Returns one shared instance built on first use with the sentinel values, so a change
        ''' made through it is seen by every later caller.
        ''' </summary>
        Public Shared ReadOnly Property Empty() As PayAllocation
            Get
                If _empty Is Nothing Then
                    _empty = New PayAllocation()
                    With _empty
                        .TradingDay = MxConstants.DATETIME_NULL
                        .EntityID = Int64.MinValue
                        .EmployeeID = Int64.MinValue
                        .JobID = Int32.MinValue
                        .LabourPayCategoryID = Nothing
                        .IsScheduled = Nothing
                        .StartTime = MxConstants.DATETIME_NULL
                        .Hours = Double.MinValue
                        .PenaltyRate = Decimal.MinValue
                        .AbsenceReasonID = Nothing
                    End With
                End If
                Return _empty
            End Get
        End Property

        Public Overrides Function ToString() As String
            Dim builder As New StringBuilder()
            builder.Append("[PayAllocation:")
            ' Only AbsenceReasonID can box to Nothing (a Nullable without a value), so it alone
            ' can print as null; the empty format item gives each value's default ToString.
            builder.AppendFormat(" {0}='{1:}'", "TradingDay", If(Items("TradingDay"), "null"))
            builder.AppendFormat(" {0}='{1:}'", "EntityID", If(Items("EntityID"), "null"))
            builder.AppendFormat(" {0}='{1:}'", "EmployeeID", If(Items("EmployeeID"), "null"))
            builder.AppendFormat(" {0}='{1:}'", "JobID", If(Items("JobID"), "null"))
            builder.AppendFormat(" {0}='{1:}'", "LabourPayCategoryID", If(Items("LabourPayCategoryID"), "null"))
            builder.AppendFormat(" {0}='{1:}'", "IsScheduled", If(Items("IsScheduled"), "null"))
            builder.AppendFormat(" {0}='{1:}'", "StartTime", If(Items("StartTime"), "null"))
            builder.AppendFormat(" {0}='{1:}'", "Hours", If(Items("Hours"), "null"))
            builder.AppendFormat(" {0}='{1:}'", "PenaltyRate", If(Items("PenaltyRate"), "null"))
            builder.AppendFormat(" {0}='{1:}'", "AbsenceReasonID", If(Items("AbsenceReasonID"), "null"))
            builder.Append("]")

            Return builder.ToString()
        End Function

        Public Shared Function PropertyInformation() As PropertyInfoCollection
            ' Lists the ten data properties by reflection in a fixed order, which the readers
            ' receive as their property set; renaming one of them makes GetProperty return Nothing
            ' here.
            Dim propertyInfo As New PropertyInfoCollection()
            Dim thisType As Type = GetType(PayAllocation)
            With propertyInfo
                .Add(thisType.GetProperty("TradingDay"))
                .Add(thisType.GetProperty("EntityID"))
                .Add(thisType.GetProperty("EmployeeID"))
                .Add(thisType.GetProperty("JobID"))
                .Add(thisType.GetProperty("LabourPayCategoryID"))
                .Add(thisType.GetProperty("IsScheduled"))
                .Add(thisType.GetProperty("StartTime"))
                .Add(thisType.GetProperty("Hours"))
                .Add(thisType.GetProperty("PenaltyRate"))
                .Add(thisType.GetProperty("AbsenceReasonID"))
            End With
            Return propertyInfo
        End Function

        Public Shared Function ReaderPropertyInformation() As PropertyInfoCollection
            ' Readers get exactly the property set from PropertyInformation.
            Return PropertyInformation()
        End Function

        'this is not the actual bk but deemed to be what 
        'makes this collection unique
        ReadOnly Property Key() As String
            Get
                ' Joins seven fields, each after a '|', using current-culture formatting; Hours,
                ' PenaltyRate and AbsenceReasonID are left out, so two allocations that differ
                ' only in those share a key and the collection keeps just one. Example: EntityID
                ' 5, EmployeeID 12, JobID 3 and IsScheduled True give
                ' |TradingDay|5|12|3|category|True|StartTime.
                Dim builder As New StringBuilder()
                builder.AppendFormat("|{0}", TradingDay)
                builder.AppendFormat("|{0}", EntityID)
                builder.AppendFormat("|{0}", EmployeeID)
                builder.AppendFormat("|{0}", JobID)
                builder.AppendFormat("|{0}", LabourPayCategoryID)
                builder.AppendFormat("|{0}", IsScheduled)
                builder.AppendFormat("|{0}", StartTime)

                Return builder.ToString()
            End Get
        End Property

#End Region

    End Class

    ''' <summary>
    ''' A frozen snapshot of a PayAllocation: the ten data properties are overridden so that any set
    ''' throws, while DateRange, UnPaidDateRanges, LabourTimeSpans and Info stay writable and start
    ''' empty.
    ''' </summary>
    <Serializable()> _
    Public NotInheritable Class ReadOnlyPayAllocation
        Inherits PayAllocation

#Region " Constructors "

        Sub New(ByVal source As PayAllocation)

            ' MyBase calls the base setters directly rather than the overrides below, which lets
            ' the constructor fill in values that any later set would reject; going through Me
            ' here would throw.
            MyBase.TradingDay = source.TradingDay
            MyBase.EntityID = source.EntityID
            MyBase.EmployeeID = source.EmployeeID
            MyBase.JobID = source.JobID
            MyBase.LabourPayCategoryID = source.LabourPayCategoryID
            MyBase.IsScheduled = source.IsScheduled
            MyBase.StartTime = source.StartTime
            MyBase.Hours = source.Hours
            MyBase.PenaltyRate = source.PenaltyRate
            MyBase.AbsenceReasonID = source.AbsenceReasonID

        End Sub

#End Region

#Region "readonly properties"

        Public Overrides Property TradingDay() As DateTime
            Get
                Return MyBase.TradingDay
            End Get
            Set(ByVal value As DateTime)
                ' Reads go to the base field and any set throws InvalidOperationException, so code
                ' that edits allocations has to work on a mutable PayAllocation, for example one
                ' made by the copy constructor.
                Throw New InvalidOperationException("Object is readonly.")
            End Set
        End Property

        Public Overrides Property EntityID() As Int64
            Get
                Return MyBase.EntityID
            End Get
            Set(ByVal value As Int64)
                Throw New InvalidOperationException("Object is readonly.")
            End Set
        End Property

        Public Overrides Property EmployeeID() As Int64
            Get
                Return MyBase.EmployeeID
            End Get
            Set(ByVal value As Int64)
                Throw New InvalidOperationException("Object is readonly.")
            End Set
        End Property

        Public Overrides Property JobID() As Int32
            Get
                Return MyBase.JobID
            End Get
            Set(ByVal value As Int32)
                Throw New InvalidOperationException("Object is readonly.")
            End Set
        End Property

        Public Overrides Property LabourPayCategoryID() As LabourPayCategory
            Get
                Return MyBase.LabourPayCategoryID
            End Get
            Set(ByVal value As LabourPayCategory)
                Throw New InvalidOperationException("Object is readonly.")
            End Set
        End Property

        Public Overrides Property IsScheduled() As Boolean
            Get
                Return MyBase.IsScheduled
            End Get
            Set(ByVal value As Boolean)
                Throw New InvalidOperationException("Object is readonly.")
            End Set
        End Property

        Public Overrides Property StartTime() As DateTime
            Get
                Return MyBase.StartTime
            End Get
            Set(ByVal value As DateTime)
                Throw New InvalidOperationException("Object is readonly.")
            End Set
        End Property

        Public Overrides Property Hours() As Double
            Get
                Return MyBase.Hours
            End Get
            Set(ByVal value As Double)
                Throw New InvalidOperationException("Object is readonly.")
            End Set
        End Property

        Public Overrides Property PenaltyRate() As Decimal
            Get
                Return MyBase.PenaltyRate
            End Get
            Set(ByVal value As Decimal)
                Throw New InvalidOperationException("Object is readonly.")
            End Set
        End Property

        Public Overrides Property AbsenceReasonID() As Int32?
            Get
                Return MyBase.AbsenceReasonID
            End Get
            Set(ByVal value As Int32?)
                Throw New InvalidOperationException("Object is readonly.")
            End Set
        End Property

#End Region

    End Class

    Public NotInheritable Class ReadOnlyPayAllocationCollection
        Inherits ObjectModel.ReadOnlyCollection(Of ReadOnlyPayAllocation)

#Region " Constructors "

        Public Sub New(ByVal collection As IList(Of ReadOnlyPayAllocation))
            ' ReadOnlyCollection wraps the given list without copying it, so it shows any change
            ' made to that list by whoever still holds it; ToReadOnly passes a list that nothing
            ' else keeps.
            MyBase.New(collection)
        End Sub

#End Region

#Region "Convenience methods"

        Function CreateReader() As MxBusinessObjectDataReader(Of ReadOnlyPayAllocation)
            ' Passes the wrapped list together with the ten-property set declared on
            ' PayAllocation, which the read-only items inherit.
            Return New MxBusinessObjectDataReader(Of ReadOnlyPayAllocation)(Me.Items, PayAllocation.PropertyInformation())
        End Function

#End Region

    End Class

End Namespace
