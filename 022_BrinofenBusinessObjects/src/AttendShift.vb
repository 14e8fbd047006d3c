' Adds the hand-written side of AttendShift, which derives from LabourTimeSpan: narrower
' constructors, cost and paid-minute calculations, break storage, validation and two sort
' comparisons. Paid minutes are the PayRange span, optionally capped by a date range, minus the
' unpaid minutes each break in Breaks reports under the same cap. IsValid rebuilds
' ValidationErrors on every read.
Option Explicit On
Option Strict On

Imports System
Imports Brinofen.Common.Data
Imports Brinofen.Common.Types
Imports System.Xml.Serialization
Imports RENVATEC.Utilities

''' <summary>
''' Some additional features.
''' </summary>
<Serializable()> _
Partial Public Class AttendShift
    Inherits Brinofen.BusinessObjects.Labour.LabourTimeSpan

#Region " Methods "

#Region " Constructors "
    ''' <summary>
    ''' Sets only ten timing and key fields, directly and with no notifications. EmployeeID stays 0,
    ''' so IsValid reports an invalid employee until it is set.
    ''' </summary>
    Public Sub New(entityId As Long, attendShiftID As Long, rostStart As DateTime, rostEnd As DateTime, payStart As DateTime, payEnd As DateTime, _
            actualStart As DateTime, actualEnd As DateTime, authorised As Integer, jobID As Long)
        _entityID = entityId
        _attendShiftID = attendShiftID
        _rostStartTime = rostStart
        _rostEndTime = rostEnd
        _payStartTime = payStart
        _payEndTime = payEnd
        _startTime = actualStart
        _endTime = actualEnd
        _authorised = authorised
        _jobID = jobID
    End Sub

    ''' <summary>
    ''' Adds the employee, payroll flag and edited-punch reason to the ten-field form; every other
    ''' field, including PayRate and the strings, keeps its type default.
    ''' </summary>
    Public Sub New(entityId As Long, attendShiftID As Long, employeeID As Long, rostStart As DateTime, rostEnd As DateTime, payStart As DateTime, payEnd As DateTime,
            actualStart As DateTime, actualEnd As DateTime, authorised As Integer, calculatePayroll As Boolean, jobID As Long, editedPunchReasonID As Integer)
        _entityID = entityId
        _attendShiftID = attendShiftID
        _rostStartTime = rostStart
        _rostEndTime = rostEnd
        _payStartTime = payStart
        _payEndTime = payEnd
        _startTime = actualStart
        _endTime = actualEnd
        _authorised = authorised
        _jobID = jobID
        _employeeID = employeeID
        _editedPunchReasonID = editedPunchReasonID
        _calculatePayroll = calculatePayroll
    End Sub
#End Region

    ''' <summary>
    ''' Costs the shift at its own PayRate through PayAllocations; the overload prices the same
    ''' allocations at a rate the caller supplies.
    ''' </summary>
    Public Function CalculateCost() As Double
        Return PayAllocations.CalculateCost(PayRate)
    End Function

    Public Function CalculateCost(jobPayrate As Decimal) As Double
        Return PayAllocations.CalculateCost(jobPayrate)
    End Function

    ''' <summary>
    ''' Maps an import to a new shift: Active and Logged are 0, Authorised True becomes 1 and False
    ''' becomes 0, and Source is "LabourHoursImport". Fields the import does not map keep the
    ''' parameterless constructor's defaults.
    ''' </summary>
    Public Shared Function FromLabourHoursImport(import As Labour.LabourHoursImport) As AttendShift
        Dim shift As New AttendShift
        With shift
            .Active = 0
            .Authorised = If(import.Authorised, 1, 0)
            .EmployeeID = import.EmployeeID.Value
            .EndTime = import.ActualEndTime
            .EntityID = import.EntityID.Value
            .JobID = import.JobID.Value
            .Logged = 0
            .PayEndTime = import.PayEndTime
            .PayRate = import.PayRate
            .PayStartTime = import.PayStartTime
            .RostEndTime = import.RostEndTime
            .RostStartTime = import.RostStartTime
            .Source = "LabourHoursImport"
            .StartTime = import.ActualStartTime
        End With
        Return shift
    End Function


#End Region

#Region " Properties "

#Region " Public "

    ''' <summary>
    ''' Breaks, UnpaidBreakHours and TotalBreakHours are plain stored values. Their setters raise no
    ''' notification and do not clear _items, and none of them appear in Items or ToString.
    ''' </summary>
    Private _breaks As New AttendShiftBreakList
    Private _unpaidBreakHours As Double
    Private _totalBreakHours As Double
    Protected Const MaxValidShiftLengthDays As Short = 1

    Public Property TotalBreakHours As Double
        Get
            Return _totalBreakHours
        End Get
        Set(value As Double)
            _totalBreakHours = value
        End Set
    End Property

    Public Property UnpaidBreakHours As Double
        Get
            Return _unpaidBreakHours
        End Get
        Set(value As Double)
            _unpaidBreakHours = value
        End Set
    End Property

    Public Property Breaks As AttendShiftBreakList
        Get
            Return _breaks
        End Get
        Set(value As AttendShiftBreakList)
            _breaks = value
        End Set
    End Property

    Public Function CalculateNetPaidMinutes() As Double
        Return CalculateNetPaidMinutes(nothing)
    End Function

    ''' <summary>
    ''' Example where the cap leaves the window unchanged: pay from 09:00 to 17:00 is 480 minutes,
    ''' and breaks reporting 30 unpaid minutes give 450. The same cap goes to CapDateRange and
    ''' CalculateUnpaidMinutes, so the span and the deduction cover the same window.
    ''' </summary>
    Public Function CalculateNetPaidMinutes(dateCap As Range(Of DateTime)) As Double

        Dim effectivePayRange As Range(Of DateTime) = DateHelper.CapDateRange(dateCap, PayRange)
        Dim calcPayMinutes As Double = effectivePayRange.End.Subtract(effectivePayRange.Start).TotalMinutes - _
                                       CalculateUnpaidMinutes(dateCap)

        Return calcPayMinutes
    End Function

    Public Function CalculateUnpaidMinutes() As Double
        Return CalculateUnpaidMinutes(nothing)
    End Function

    ''' <summary>
    ''' Sums only breaks whose BreakPayEndTime is set; a break holding DATETIME_NULL there adds
    ''' nothing, and a Nothing or empty Breaks list yields 0.
    ''' </summary>
    Public Function CalculateUnpaidMinutes(dateCap As Range(Of DateTime)) As Double
        Dim unpaidMinutes As Double = 0
        If Breaks IsNot Nothing Then
            For Each shiftBreak As AttendShiftBreak In Breaks
                If shiftBreak.BreakPayEndTime <> MxConstants.DATETIME_NULL Then ' Check if could be paid break
                    unpaidMinutes = unpaidMinutes + shiftBreak.CalculateUnpaidMinutes(dateCap)
                End If
            Next
        End If
        Return unpaidMinutes
    End Function

    Public Overrides Property PayRange As DateRange
        Get
            ' Builds a new DateRange on each read, so changing the returned range does not move
            ' the shift; the setter writes both pay properties instead.
            Return New DateRange(PayStartTime, PayEndTime)
        End Get
        Set(value As DateRange)
            PayStartTime = value.Start
            PayEndTime = value.End
        End Set
    End Property


    Public Shared Function CompareByPayStart(x As AttendShift, y As AttendShift) As Integer
        ' Sorts ascending by PayStartTime in the Comparison shape that List.Sort accepts. Equal
        ' starts return 0, and List.Sort then keeps no defined order between them.
        Return x.PayStartTime.CompareTo(y.PayStartTime)
    End Function

    Public Overrides ReadOnly Property IsValid As Boolean
        Get
            Dim valid As Boolean = True
            ' Clearing first stops repeated reads from piling up errors. All three checks run, so
            ' every failing key is reported. For example, EmployeeID 0, JobID 5 and EntityID
            ' Long.MinValue give two errors and False.
            ValidationErrors.Clear()

            'Ensure there is an employeeid
            If Me.EmployeeID = Nothing OrElse Me.EmployeeID = Long.MinValue Then
                ValidationErrors.Add(New MxEvent(MxEvent.EventType.ErrorEvent, "Invalid EmployeeId"))
                valid = False
            End If

            'Ensure there is a JobID
            If Me.JobID = Long.MinValue OrElse Me.JobID = Nothing Then
                ValidationErrors.Add(New MxEvent(MxEvent.EventType.ErrorEvent, "Invalid JobId"))
                valid = False
            End If

            'Ensure there is an EntityID
            If Me.EntityID = Nothing OrElse Me.EntityID = Long.MinValue Then
                ValidationErrors.Add(New MxEvent(MxEvent.EventType.ErrorEvent, "Invalid EntityId"))
                valid = False
            End If

            Return valid

        End Get
    End Property

#End Region

#Region " Shared "
    Public Shared Function CompareByEntityIDEmployeeIDPayStartTime(shift1 As AttendShift, shift2 As AttendShift) As Integer
        Dim returnValue As Integer
        ' Orders by EntityID, then EmployeeID, then PayStartTime. (entity 1, employee 7) sorts
        ' after (entity 1, employee 3) whatever their pay starts, because the employee branch
        ' decides before any times are compared.
        If shift1.EntityID = shift2.EntityID AndAlso shift1.EmployeeID = shift2.EmployeeID Then
            returnValue = shift1.PayStartTime.CompareTo(shift2.PayStartTime)
        ElseIf shift1.EntityID <> shift2.EntityID Then
            returnValue = shift1.EntityID.CompareTo(shift2.EntityID)
        ElseIf shift1.EmployeeID <> shift2.EmployeeID Then
            returnValue = shift1.EmployeeID.CompareTo(shift2.EmployeeID)
        End If
        Return returnValue
    End Function
#End Region

#End Region

End Class
