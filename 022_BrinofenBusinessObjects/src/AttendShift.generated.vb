' Holds one attendance shift as 24 typed fields and keeps a name-to-value dictionary of them in
' _items, built only when Items is read. Each property setter compares the incoming value with the
' stored one. Only on a real change does it store the value, raise OnPropertyChanged with the
' property name and discard _items, so the next Items read rebuilds the dictionary. The
' constructors fill the fields from explicit arguments, a DataRow, an IDataReader, an IDictionary
' or another AttendShift. The row, reader, dictionary and copy forms then call NewExtended to load
' NetPayHours and UnpaidBreakHours too. Items feeds ToString, and PropertyInformation lists the
' same properties by reflection in the same order.
Option Explicit On
Option Strict On

Imports System
Imports System.Collections
Imports System.Collections.Generic
Imports System.Configuration
Imports System.Data
Imports System.Reflection
Imports Brinofen.Common.Data
Imports Brinofen.Common.Types
Imports System.Text
Imports System.Xml.Serialization
Imports RENVATEC.Utilities

Partial Public Class AttendShift

#Region " Properties "

    ''' <remarks/>
#Region "AttendShiftID"
    ''' <summary>
    ''' The DebuggerBrowsable attribute hides this backing field in debugger variable windows, so
    ''' only the AttendShiftID property shows there. The row, reader and dictionary constructors
    ''' pass Long.MinValue as the fallback for this field, which is the same marker Empty assigns.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _attendShiftID As Long
<System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1811", MessageId:="Brinofen.BusinessObjects.AttendShift.set_AttendShiftID(System.Int64)")> _
    Public Overridable Property AttendShiftID() As Long
        Get
            Return Me._attendShiftID
        End Get
        Set
            ' Long is a value type, so CObj boxes it and the result is never Nothing. The first
            ' and third clauses are therefore always False, and the test reduces to Not
            ' _attendShiftID.Equals(value). Assigning 42 over 42 does nothing; assigning 43 over
            ' 42 stores it, notifies and clears the cache, so repeated identical writes raise no
            ' events.
            If (CObj(Me._attendShiftID) Is Nothing AndAlso Not CObj(value) Is Nothing) OrElse (Not CObj(value) Is Nothing AndAlso Not Me._attendShiftID.Equals(value) OrElse CObj(value) Is Nothing AndAlso Not CObj(Me._attendShiftID) Is Nothing) Then
                Me._attendShiftID = value
                ' Runs after the field is stored and before _items is cleared. Anything
                ' OnPropertyChanged does during this call sees the new AttendShiftID, but if it
                ' reads Items it still gets the previous snapshot.
                OnPropertyChanged("AttendShiftID")

                ' Dropping the cached dictionary is what keeps Items and ToString in step with the
                ' fields. Any code that writes a backing field directly after Items has been read
                ' must also set _items to Nothing, or Items keeps returning the old boxed value.
                Me._items = Nothing ' Flush cache
            End If
        End Set
    End Property
#End Region
    ''' <remarks/>
#Region "EmployeeID"
    ''' <summary>
    ''' The data constructors fall back to Long.MinValue here. IsValid rejects both that marker and
    ''' 0, because comparing a Long with Nothing tests for 0.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _employeeID As Long
<System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1811", MessageId:="Brinofen.BusinessObjects.AttendShift.set_EmployeeID(System.Int64)")> _
    Public Overridable Property EmployeeID() As Long
        Get
            Return Me._employeeID
        End Get
        Set
            ' This is the same boxed test as AttendShiftID, so it is a plain inequality check:
            ' writing the current employee again neither notifies nor clears _items.
            If (CObj(Me._employeeID) Is Nothing AndAlso Not CObj(value) Is Nothing) OrElse (Not CObj(value) Is Nothing AndAlso Not Me._employeeID.Equals(value) OrElse CObj(value) Is Nothing AndAlso Not CObj(Me._employeeID) Is Nothing) Then
                Me._employeeID = value
                OnPropertyChanged("EmployeeID")

                Me._items = Nothing ' Flush cache
            End If
        End Set
    End Property
#End Region
    ''' <remarks/>
#Region "EmployeeName"
    ''' <summary>
    ''' This string field may hold either Nothing or String.Empty as its no-value form. The row and
    ''' reader constructors pass Nothing as the fallback, while the dictionary constructor and Empty
    ''' use String.Empty, so callers have to handle both.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _employeeName As String
<System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1811", MessageId:="Brinofen.BusinessObjects.AttendShift.set_EmployeeName(System.String)")> _
    Public Overridable Property EmployeeName() As String
        Get
            Return Me._employeeName
        End Get
        Set
            ' The test is null-aware. Nothing to "abc" is a change through the first clause, "abc"
            ' to Nothing through the third, and Nothing to Nothing is no change. Between two
            ' strings, String.Equals compares ordinally and case-sensitively, so "abc" to "ABC"
            ' counts as a change and clears the cache. A Nothing field is caught by the first
            ' clause before the second clause can call Equals on it.
            If (Me._employeeName Is Nothing AndAlso Not value Is Nothing) OrElse (Not value Is Nothing AndAlso Not Me._employeeName.Equals(value) OrElse value Is Nothing AndAlso Not Me._employeeName Is Nothing) Then
                Me._employeeName = value
                OnPropertyChanged("EmployeeName")

                Me._items = Nothing ' Flush cache
            End If
        End Set
    End Property
#End Region
    ''' <remarks/>
#Region "StartTime"
    ''' <summary>
    ''' Holds the actual start of the shift, which the constructors in the other partial file take
    ''' as actualStart. The data constructors fall back to MxConstants.DATETIME_NULL.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _startTime As Date
<System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1811", MessageId:="Brinofen.BusinessObjects.AttendShift.set_StartTime(System.DateTime)")> _
    Public Overridable Property StartTime() As Date
        Get
            Return Me._startTime
        End Get
        Set
            ' Date is a value type, so this reduces to Not Equals. DateTime.Equals compares ticks
            ' only, so two values at the same instant but with different Kind count as equal and
            ' raise no notification.
            If (CObj(Me._startTime) Is Nothing AndAlso Not CObj(value) Is Nothing) OrElse (Not CObj(value) Is Nothing AndAlso Not Me._startTime.Equals(value) OrElse CObj(value) Is Nothing AndAlso Not CObj(Me._startTime) Is Nothing) Then
                Me._startTime = value
                OnPropertyChanged("StartTime")

                Me._items = Nothing ' Flush cache
            End If
        End Set
    End Property
#End Region
    ''' <remarks/>
#Region "EndTime"
    ''' <summary>
    ''' Holds the actual end, paired with StartTime. It is taken as actualEnd by the other file's
    ''' constructors and as ActualEndTime by FromLabourHoursImport.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _endTime As Date
<System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1811", MessageId:="Brinofen.BusinessObjects.AttendShift.set_EndTime(System.DateTime)")> _
    Public Overridable Property EndTime() As Date
        Get
            Return Me._endTime
        End Get
        Set
            ' Same value-type comparison as StartTime: only a different tick count stores the
            ' value and clears _items.
            If (CObj(Me._endTime) Is Nothing AndAlso Not CObj(value) Is Nothing) OrElse (Not CObj(value) Is Nothing AndAlso Not Me._endTime.Equals(value) OrElse CObj(value) Is Nothing AndAlso Not CObj(Me._endTime) Is Nothing) Then
                Me._endTime = value
                OnPropertyChanged("EndTime")

                Me._items = Nothing ' Flush cache
            End If
        End Set
    End Property
#End Region
    ''' <remarks/>
#Region "Active"
    ''' <summary>
    ''' An Integer flag. Empty and the data constructors use Integer.MinValue as its no-value
    ''' marker, while FromLabourHoursImport sets 0.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _active As Integer
<System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1811", MessageId:="Brinofen.BusinessObjects.AttendShift.set_Active(System.Int32)")> _
    Public Overridable Property Active() As Integer
        Get
            Return Me._active
        End Get
        Set
            ' Integer comparison through Equals: writing 0 over 0 is ignored, while 0 to 1
            ' notifies and clears the cache.
            If (CObj(Me._active) Is Nothing AndAlso Not CObj(value) Is Nothing) OrElse (Not CObj(value) Is Nothing AndAlso Not Me._active.Equals(value) OrElse CObj(value) Is Nothing AndAlso Not CObj(Me._active) Is Nothing) Then
                Me._active = value
                OnPropertyChanged("Active")

                Me._items = Nothing ' Flush cache
            End If
        End Set
    End Property
#End Region
    ''' <remarks/>
#Region "Source"
    ''' <summary>
    ''' Text naming where the record came from; FromLabourHoursImport writes the literal
    ''' "LabourHoursImport" here.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _source As String
<System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1811", MessageId:="Brinofen.BusinessObjects.AttendShift.set_Source(System.String)")> _
    Public Overridable Property Source() As String
        Get
            Return Me._source
        End Get
        Set
            ' Uses the same null-aware, case-sensitive test as EmployeeName, so changing only the
            ' letter case still counts as a change.
            If (Me._source Is Nothing AndAlso Not value Is Nothing) OrElse (Not value Is Nothing AndAlso Not Me._source.Equals(value) OrElse value Is Nothing AndAlso Not Me._source Is Nothing) Then
                Me._source = value
                OnPropertyChanged("Source")

                Me._items = Nothing ' Flush cache
            End If
        End Set
    End Property
#End Region
    ''' <remarks/>
#Region "SourceID"
    ''' <summary>
    ''' A String, so its fallbacks follow EmployeeName: Nothing from a row or reader, String.Empty
    ''' from a dictionary or from Empty.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _sourceID As String
<System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1811", MessageId:="Brinofen.BusinessObjects.AttendShift.set_SourceID(System.String)")> _
    Public Overridable Property SourceID() As String
        Get
            Return Me._sourceID
        End Get
        Set
            If (Me._sourceID Is Nothing AndAlso Not value Is Nothing) OrElse (Not value Is Nothing AndAlso Not Me._sourceID.Equals(value) OrElse value Is Nothing AndAlso Not Me._sourceID Is Nothing) Then
                Me._sourceID = value
                OnPropertyChanged("SourceID")

                Me._items = Nothing ' Flush cache
            End If
        End Set
    End Property
#End Region
    ''' <remarks/>
#Region "RostStartTime"
    ''' <summary>
    ''' The rostered start, kept apart from the actual StartTime and the paid PayStartTime; the
    ''' other file's constructors take it as rostStart.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _rostStartTime As Date
<System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1811", MessageId:="Brinofen.BusinessObjects.AttendShift.set_RostStartTime(System.DateTime)")> _
    Public Overridable Property RostStartTime() As Date
        Get
            Return Me._rostStartTime
        End Get
        Set
            If (CObj(Me._rostStartTime) Is Nothing AndAlso Not CObj(value) Is Nothing) OrElse (Not CObj(value) Is Nothing AndAlso Not Me._rostStartTime.Equals(value) OrElse CObj(value) Is Nothing AndAlso Not CObj(Me._rostStartTime) Is Nothing) Then
                Me._rostStartTime = value
                OnPropertyChanged("RostStartTime")

                Me._items = Nothing ' Flush cache
            End If
        End Set
    End Property
#End Region
    ''' <remarks/>
#Region "RostEndTime"
    ''' <summary>
    ''' The rostered end, paired with RostStartTime. It falls back to MxConstants.DATETIME_NULL like
    ''' every other Date field here.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _rostEndTime As Date
<System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1811", MessageId:="Brinofen.BusinessObjects.AttendShift.set_RostEndTime(System.DateTime)")> _
    Public Overridable Property RostEndTime() As Date
        Get
            Return Me._rostEndTime
        End Get
        Set
            If (CObj(Me._rostEndTime) Is Nothing AndAlso Not CObj(value) Is Nothing) OrElse (Not CObj(value) Is Nothing AndAlso Not Me._rostEndTime.Equals(value) OrElse CObj(value) Is Nothing AndAlso Not CObj(Me._rostEndTime) Is Nothing) Then
                Me._rostEndTime = value
                OnPropertyChanged("RostEndTime")

                Me._items = Nothing ' Flush cache
            End If
        End Set
    End Property
#End Region
    ''' <remarks/>
#Region "PayStartTime"
    ''' <summary>
    ''' Start of the paid window. PayRange, CompareByPayStart and
    ''' CompareByEntityIDEmployeeIDPayStartTime all read it, so changing it moves the shift in
    ''' sorted lists and changes CalculateNetPaidMinutes.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _payStartTime As Date
<System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1811", MessageId:="Brinofen.BusinessObjects.AttendShift.set_PayStartTime(System.DateTime)")> _
    Public Overridable Property PayStartTime() As Date
        Get
            Return Me._payStartTime
        End Get
        Set
            ' PayRange's setter writes through this property, so assigning a range whose start is
            ' unchanged raises nothing for the start.
            If (CObj(Me._payStartTime) Is Nothing AndAlso Not CObj(value) Is Nothing) OrElse (Not CObj(value) Is Nothing AndAlso Not Me._payStartTime.Equals(value) OrElse CObj(value) Is Nothing AndAlso Not CObj(Me._payStartTime) Is Nothing) Then
                Me._payStartTime = value
                OnPropertyChanged("PayStartTime")

                Me._items = Nothing ' Flush cache
            End If
        End Set
    End Property
#End Region
    ''' <remarks/>
#Region "PayEndTime"
    ''' <summary>
    ''' End of the paid window; PayRange pairs it with PayStartTime to build the span that
    ''' CalculateNetPaidMinutes measures.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _payEndTime As Date
<System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1811", MessageId:="Brinofen.BusinessObjects.AttendShift.set_PayEndTime(System.DateTime)")> _
    Public Overridable Property PayEndTime() As Date
        Get
            Return Me._payEndTime
        End Get
        Set
            ' A PayRange assignment writes PayStartTime first and then this property, so changing
            ' both ends raises two notifications and clears _items twice.
            If (CObj(Me._payEndTime) Is Nothing AndAlso Not CObj(value) Is Nothing) OrElse (Not CObj(value) Is Nothing AndAlso Not Me._payEndTime.Equals(value) OrElse CObj(value) Is Nothing AndAlso Not CObj(Me._payEndTime) Is Nothing) Then
                Me._payEndTime = value
                OnPropertyChanged("PayEndTime")

                Me._items = Nothing ' Flush cache
            End If
        End Set
    End Property
#End Region
    ''' <remarks/>
#Region "Authorised"
    ''' <summary>
    ''' An Integer rather than a Boolean; FromLabourHoursImport maps True to 1 and False to 0.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _authorised As Integer
<System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1811", MessageId:="Brinofen.BusinessObjects.AttendShift.set_Authorised(System.Int32)")> _
    Public Overridable Property Authorised() As Integer
        Get
            Return Me._authorised
        End Get
        Set
            If (CObj(Me._authorised) Is Nothing AndAlso Not CObj(value) Is Nothing) OrElse (Not CObj(value) Is Nothing AndAlso Not Me._authorised.Equals(value) OrElse CObj(value) Is Nothing AndAlso Not CObj(Me._authorised) Is Nothing) Then
                Me._authorised = value
                OnPropertyChanged("Authorised")

                Me._items = Nothing ' Flush cache
            End If
        End Set
    End Property
#End Region
    ''' <remarks/>
#Region "JobID"
    ''' <summary>
    ''' IsValid rejects both Long.MinValue and 0 here, and the data constructors use Long.MinValue
    ''' as the fallback.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _jobID As Long
<System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1811", MessageId:="Brinofen.BusinessObjects.AttendShift.set_JobID(System.Int64)")> _
    Public Overridable Property JobID() As Long
        Get
            Return Me._jobID
        End Get
        Set
            If (CObj(Me._jobID) Is Nothing AndAlso Not CObj(value) Is Nothing) OrElse (Not CObj(value) Is Nothing AndAlso Not Me._jobID.Equals(value) OrElse CObj(value) Is Nothing AndAlso Not CObj(Me._jobID) Is Nothing) Then
                Me._jobID = value
                OnPropertyChanged("JobID")

                Me._items = Nothing ' Flush cache
            End If
        End Set
    End Property
#End Region
    ''' <remarks/>
#Region "PayRate"
    ''' <summary>
    ''' A Decimal, so the Equals test is numeric: 12.5 and 12.50 compare equal, and setting one over
    ''' the other raises nothing. CalculateCost() passes this rate to PayAllocations.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _payRate As Decimal
<System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1811", MessageId:="Brinofen.BusinessObjects.AttendShift.set_PayRate(System.Decimal)")> _
    Public Overridable Property PayRate() As Decimal
        Get
            Return Me._payRate
        End Get
        Set
            If (CObj(Me._payRate) Is Nothing AndAlso Not CObj(value) Is Nothing) OrElse (Not CObj(value) Is Nothing AndAlso Not Me._payRate.Equals(value) OrElse CObj(value) Is Nothing AndAlso Not CObj(Me._payRate) Is Nothing) Then
                Me._payRate = value
                OnPropertyChanged("PayRate")

                Me._items = Nothing ' Flush cache
            End If
        End Set
    End Property
#End Region
    ''' <remarks/>
#Region "EntityID"
    ''' <summary>
    ''' IsValid applies the same Long.MinValue-or-0 rule to this field. It is also the first key in
    ''' CompareByEntityIDEmployeeIDPayStartTime.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _entityID As Long
<System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1811", MessageId:="Brinofen.BusinessObjects.AttendShift.set_EntityID(System.Int64)")> _
    Public Overridable Property EntityID() As Long
        Get
            Return Me._entityID
        End Get
        Set
            If (CObj(Me._entityID) Is Nothing AndAlso Not CObj(value) Is Nothing) OrElse (Not CObj(value) Is Nothing AndAlso Not Me._entityID.Equals(value) OrElse CObj(value) Is Nothing AndAlso Not CObj(Me._entityID) Is Nothing) Then
                Me._entityID = value
                OnPropertyChanged("EntityID")

                Me._items = Nothing ' Flush cache
            End If
        End Set
    End Property
#End Region
    ''' <remarks/>
#Region "IsSalesRelated"
    ''' <summary>
    ''' Every loader falls back to False, so a missing value and a stored False look the same once
    ''' loaded.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _isSalesRelated As Boolean
<System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1811", MessageId:="Brinofen.BusinessObjects.AttendShift.set_IsSalesRelated(System.Boolean)")> _
    Public Overridable Property IsSalesRelated() As Boolean
        Get
            Return Me._isSalesRelated
        End Get
        Set
            If (CObj(Me._isSalesRelated) Is Nothing AndAlso Not CObj(value) Is Nothing) OrElse (Not CObj(value) Is Nothing AndAlso Not Me._isSalesRelated.Equals(value) OrElse CObj(value) Is Nothing AndAlso Not CObj(Me._isSalesRelated) Is Nothing) Then
                Me._isSalesRelated = value
                OnPropertyChanged("IsSalesRelated")

                Me._items = Nothing ' Flush cache
            End If
        End Set
    End Property
#End Region
    ''' <remarks/>
#Region "Salary"
    ''' <summary>
    ''' Decimal.MinValue marks "no salary" in Empty and in the data constructors' fallbacks.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _salary As Decimal
<System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1811", MessageId:="Brinofen.BusinessObjects.AttendShift.set_Salary(System.Decimal)")> _
    Public Overridable Property Salary() As Decimal
        Get
            Return Me._salary
        End Get
        Set
            If (CObj(Me._salary) Is Nothing AndAlso Not CObj(value) Is Nothing) OrElse (Not CObj(value) Is Nothing AndAlso Not Me._salary.Equals(value) OrElse CObj(value) Is Nothing AndAlso Not CObj(Me._salary) Is Nothing) Then
                Me._salary = value
                OnPropertyChanged("Salary")

                Me._items = Nothing ' Flush cache
            End If
        End Set
    End Property
#End Region
    ''' <remarks/>
#Region "LastConfirmed"
    ''' <summary>
    ''' Falls back to MxConstants.DATETIME_NULL. Only the full-argument, row, reader, dictionary and
    ''' copy constructors fill it.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _lastConfirmed As Date
<System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1811", MessageId:="Brinofen.BusinessObjects.AttendShift.set_LastConfirmed(System.DateTime)")> _
    Public Overridable Property LastConfirmed() As Date
        Get
            Return Me._lastConfirmed
        End Get
        Set
            If (CObj(Me._lastConfirmed) Is Nothing AndAlso Not CObj(value) Is Nothing) OrElse (Not CObj(value) Is Nothing AndAlso Not Me._lastConfirmed.Equals(value) OrElse CObj(value) Is Nothing AndAlso Not CObj(Me._lastConfirmed) Is Nothing) Then
                Me._lastConfirmed = value
                OnPropertyChanged("LastConfirmed")

                Me._items = Nothing ' Flush cache
            End If
        End Set
    End Property
#End Region
    ''' <remarks/>
#Region "Updated"
    ''' <summary>
    ''' An Integer whose no-value marker is Integer.MinValue in both the loaders and Empty.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _updated As Integer
<System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1811", MessageId:="Brinofen.BusinessObjects.AttendShift.set_Updated(System.Int32)")> _
    Public Overridable Property Updated() As Integer
        Get
            Return Me._updated
        End Get
        Set
            If (CObj(Me._updated) Is Nothing AndAlso Not CObj(value) Is Nothing) OrElse (Not CObj(value) Is Nothing AndAlso Not Me._updated.Equals(value) OrElse CObj(value) Is Nothing AndAlso Not CObj(Me._updated) Is Nothing) Then
                Me._updated = value
                OnPropertyChanged("Updated")

                Me._items = Nothing ' Flush cache
            End If
        End Set
    End Property
#End Region
    ''' <remarks/>
#Region "Logged"
    ''' <summary>
    ''' An Integer with an Integer.MinValue marker; FromLabourHoursImport sets it to 0.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _logged As Integer
<System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1811", MessageId:="Brinofen.BusinessObjects.AttendShift.set_Logged(System.Int32)")> _
    Public Overridable Property Logged() As Integer
        Get
            Return Me._logged
        End Get
        Set
            If (CObj(Me._logged) Is Nothing AndAlso Not CObj(value) Is Nothing) OrElse (Not CObj(value) Is Nothing AndAlso Not Me._logged.Equals(value) OrElse CObj(value) Is Nothing AndAlso Not CObj(Me._logged) Is Nothing) Then
                Me._logged = value
                OnPropertyChanged("Logged")

                Me._items = Nothing ' Flush cache
            End If
        End Set
    End Property
#End Region
    ''' <remarks/>
#Region "Info"
    ''' <summary>
    ''' A free-text String with the same Nothing-or-String.Empty split as the other strings,
    ''' depending on which constructor loaded it.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _info As String
<System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1811", MessageId:="Brinofen.BusinessObjects.AttendShift.set_Info(System.String)")> _
    Public Overridable Property Info() As String
        Get
            Return Me._info
        End Get
        Set
            If (Me._info Is Nothing AndAlso Not value Is Nothing) OrElse (Not value Is Nothing AndAlso Not Me._info.Equals(value) OrElse value Is Nothing AndAlso Not Me._info Is Nothing) Then
                Me._info = value
                OnPropertyChanged("Info")

                Me._items = Nothing ' Flush cache
            End If
        End Set
    End Property
#End Region
    ''' <remarks/>
#Region "CalculatePayroll"
    ''' <summary>
    ''' A Boolean that falls back to False. The other file's longer constructor takes it as
    ''' calculatePayroll.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _calculatePayroll As Boolean
<System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1811", MessageId:="Brinofen.BusinessObjects.AttendShift.set_CalculatePayroll(System.Boolean)")> _
    Public Overridable Property CalculatePayroll() As Boolean
        Get
            Return Me._calculatePayroll
        End Get
        Set
            If (CObj(Me._calculatePayroll) Is Nothing AndAlso Not CObj(value) Is Nothing) OrElse (Not CObj(value) Is Nothing AndAlso Not Me._calculatePayroll.Equals(value) OrElse CObj(value) Is Nothing AndAlso Not CObj(Me._calculatePayroll) Is Nothing) Then
                Me._calculatePayroll = value
                OnPropertyChanged("CalculatePayroll")

                Me._items = Nothing ' Flush cache
            End If
        End Set
    End Property
#End Region
    ''' <remarks/>
#Region "EditedPunchReasonID"
    ''' <summary>
    ''' Integer.MinValue is the fallback and the Empty marker. The other file's longer constructor
    ''' takes it as editedPunchReasonID.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _editedPunchReasonID As Integer
<System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1811", MessageId:="Brinofen.BusinessObjects.AttendShift.set_EditedPunchReasonID(System.Int32)")> _
    Public Overridable Property EditedPunchReasonID() As Integer
        Get
            Return Me._editedPunchReasonID
        End Get
        Set
            If (CObj(Me._editedPunchReasonID) Is Nothing AndAlso Not CObj(value) Is Nothing) OrElse (Not CObj(value) Is Nothing AndAlso Not Me._editedPunchReasonID.Equals(value) OrElse CObj(value) Is Nothing AndAlso Not CObj(Me._editedPunchReasonID) Is Nothing) Then
                Me._editedPunchReasonID = value
                OnPropertyChanged("EditedPunchReasonID")

                Me._items = Nothing ' Flush cache
            End If
        End Set
    End Property
#End Region
#End Region

#Region " Methods "

#Region " Constructors "

    ''' <summary>
    ''' Leaves every field at its type default (0, Nothing, DateTime.MinValue, False), not at the
    ''' MinValue markers used by Empty and the data constructors. The NewExtended overload it calls
    ''' is empty.
    ''' </summary>
    Public Sub New()
        NewExtended()
    End Sub

    ''' <summary>
    ''' Assigns the backing fields directly, so no OnPropertyChanged fires for the initial values.
    ''' The closing NewExtended call gets the same arguments but its body is empty, so this path
    ''' loads no NetPayHours or UnpaidBreakHours.
    ''' </summary>
    Public Sub New(attendShiftID As Long, employeeID As Long, employeeName As String, startTime As Date, endTime As Date, active As Integer, source As String, sourceID As String, rostStartTime As Date, rostEndTime As Date, payStartTime As Date, payEndTime As Date, authorised As Integer, jobID As Long, payRate As Decimal, entityID As Long, isSalesRelated As Boolean, salary As Decimal, lastConfirmed As Date, updated As Integer, logged As Integer, info As String, calculatePayroll As Boolean, editedPunchReasonID As Integer)
        Me._attendShiftID = attendShiftID
        Me._employeeID = employeeID
        Me._employeeName = employeeName
        Me._startTime = startTime
        Me._endTime = endTime
        Me._active = active
        Me._source = source
        Me._sourceID = sourceID
        Me._rostStartTime = rostStartTime
        Me._rostEndTime = rostEndTime
        Me._payStartTime = payStartTime
        Me._payEndTime = payEndTime
        Me._authorised = authorised
        Me._jobID = jobID
        Me._payRate = payRate
        Me._entityID = entityID
        Me._isSalesRelated = isSalesRelated
        Me._salary = salary
        Me._lastConfirmed = lastConfirmed
        Me._updated = updated
        Me._logged = logged
        Me._info = info
        Me._calculatePayroll = calculatePayroll
        Me._editedPunchReasonID = editedPunchReasonID
        NewExtended(attendShiftID, employeeID, employeeName, startTime, endTime, active, source, sourceID, rostStartTime, rostEndTime, payStartTime, payEndTime, authorised, jobID, payRate, entityID, isSalesRelated, salary, lastConfirmed, updated, logged, info, calculatePayroll, editedPunchReasonID)
    End Sub

    ''' <summary>
    ''' Reads each column with a fallback that matches the field's no-value marker: Long.MinValue,
    ''' Integer.MinValue, Decimal.MinValue, MxConstants.DATETIME_NULL, False, or Nothing for
    ''' strings. The string reads use the explicit Of String form because a bare Nothing fallback
    ''' gives type inference nothing to infer from.
    ''' </summary>
    Public Sub New(row As DataRow)
        Me._attendShiftID = DataHelper.TryGetValueFromRow(row, "AttendShiftID", Long.MinValue)
        Me._employeeID = DataHelper.TryGetValueFromRow(row, "EmployeeID", Long.MinValue)
        Me._employeeName = DataHelper.TryGetValueFromRow(Of String)(row, "EmployeeName", Nothing)
        Me._startTime = DataHelper.TryGetValueFromRow(row, "StartTime", MxConstants.DATETIME_NULL)
        Me._endTime = DataHelper.TryGetValueFromRow(row, "EndTime", MxConstants.DATETIME_NULL)
        Me._active = DataHelper.TryGetValueFromRow(row, "Active", Integer.MinValue)
        Me._source = DataHelper.TryGetValueFromRow(Of String)(row, "Source", Nothing)
        Me._sourceID = DataHelper.TryGetValueFromRow(Of String)(row, "SourceID", Nothing)
        Me._rostStartTime = DataHelper.TryGetValueFromRow(row, "RostStartTime", MxConstants.DATETIME_NULL)
        Me._rostEndTime = DataHelper.TryGetValueFromRow(row, "RostEndTime", MxConstants.DATETIME_NULL)
        Me._payStartTime = DataHelper.TryGetValueFromRow(row, "PayStartTime", MxConstants.DATETIME_NULL)
        Me._payEndTime = DataHelper.TryGetValueFromRow(row, "PayEndTime", MxConstants.DATETIME_NULL)
        Me._authorised = DataHelper.TryGetValueFromRow(row, "Authorised", Integer.MinValue)
        Me._jobID = DataHelper.TryGetValueFromRow(row, "JobID", Long.MinValue)
        Me._payRate = DataHelper.TryGetValueFromRow(row, "PayRate", Decimal.MinValue)
        Me._entityID = DataHelper.TryGetValueFromRow(row, "EntityID", Long.MinValue)
        Me._isSalesRelated = DataHelper.TryGetValueFromRow(row, "IsSalesRelated", False)
        Me._salary = DataHelper.TryGetValueFromRow(row, "Salary", Decimal.MinValue)
        Me._lastConfirmed = DataHelper.TryGetValueFromRow(row, "LastConfirmed", MxConstants.DATETIME_NULL)
        Me._updated = DataHelper.TryGetValueFromRow(row, "Updated", Integer.MinValue)
        Me._logged = DataHelper.TryGetValueFromRow(row, "Logged", Integer.MinValue)
        Me._info = DataHelper.TryGetValueFromRow(Of String)(row, "Info", Nothing)
        Me._calculatePayroll = DataHelper.TryGetValueFromRow(row, "CalculatePayroll", False)
        Me._editedPunchReasonID = DataHelper.TryGetValueFromRow(row, "EditedPunchReasonID", Integer.MinValue)
        ' Runs after all 24 fields are set, and reads the two extra hour columns through
        ' MxDataUtility rather than DataHelper.
        NewExtended(row)
    End Sub

    ''' <summary>
    ''' Closes the reader once the fields are read, which suits a single-row fetch. When stepping
    ''' through a multi-row reader, use the two-argument form with False so the reader stays open.
    ''' </summary>
    Public Sub New(reader As IDataReader)
        Me.New(reader, True)
    End Sub

    Public Sub New(reader As IDataReader, closeAfterRead As Boolean)
        Me._attendShiftID = DataHelper.TryGetValueFromReader(reader, "AttendShiftID", Long.MinValue)
        Me._employeeID = DataHelper.TryGetValueFromReader(reader, "EmployeeID", Long.MinValue)
        Me._employeeName = DataHelper.TryGetValueFromReader(Of String)(reader, "EmployeeName", Nothing)
        Me._startTime = DataHelper.TryGetValueFromReader(reader, "StartTime", MxConstants.DATETIME_NULL)
        Me._endTime = DataHelper.TryGetValueFromReader(reader, "EndTime", MxConstants.DATETIME_NULL)
        Me._active = DataHelper.TryGetValueFromReader(reader, "Active", Integer.MinValue)
        Me._source = DataHelper.TryGetValueFromReader(Of String)(reader, "Source", Nothing)
        Me._sourceID = DataHelper.TryGetValueFromReader(Of String)(reader, "SourceID", Nothing)
        Me._rostStartTime = DataHelper.TryGetValueFromReader(reader, "RostStartTime", MxConstants.DATETIME_NULL)
        Me._rostEndTime = DataHelper.TryGetValueFromReader(reader, "RostEndTime", MxConstants.DATETIME_NULL)
        Me._payStartTime = DataHelper.TryGetValueFromReader(reader, "PayStartTime", MxConstants.DATETIME_NULL)
        Me._payEndTime = DataHelper.TryGetValueFromReader(reader, "PayEndTime", MxConstants.DATETIME_NULL)
        Me._authorised = DataHelper.TryGetValueFromReader(reader, "Authorised", Integer.MinValue)
        Me._jobID = DataHelper.TryGetValueFromReader(reader, "JobID", Long.MinValue)
        Me._payRate = DataHelper.TryGetValueFromReader(reader, "PayRate", Decimal.MinValue)
        Me._entityID = DataHelper.TryGetValueFromReader(reader, "EntityID", Long.MinValue)
        Me._isSalesRelated = DataHelper.TryGetValueFromReader(reader, "IsSalesRelated", False)
        Me._salary = DataHelper.TryGetValueFromReader(reader, "Salary", Decimal.MinValue)
        Me._lastConfirmed = DataHelper.TryGetValueFromReader(reader, "LastConfirmed", MxConstants.DATETIME_NULL)
        Me._updated = DataHelper.TryGetValueFromReader(reader, "Updated", Integer.MinValue)
        Me._logged = DataHelper.TryGetValueFromReader(reader, "Logged", Integer.MinValue)
        Me._info = DataHelper.TryGetValueFromReader(Of String)(reader, "Info", Nothing)
        Me._calculatePayroll = DataHelper.TryGetValueFromReader(reader, "CalculatePayroll", False)
        Me._editedPunchReasonID = DataHelper.TryGetValueFromReader(reader, "EditedPunchReasonID", Integer.MinValue)
        ' Must run before Close, because NewExtended reads NetPayHours and UnpaidBreakHours from
        ' this same reader.
        NewExtended(reader)

        If closeAfterRead Then
            reader.Close()
        End If
    End Sub

    ''' <summary>
    ''' Uses the same fields and numeric markers as the row form, but strings fall back to
    ''' String.Empty instead of Nothing. A shift built from a dictionary and one built from a row
    ''' can therefore differ in EmployeeName, Source, SourceID and Info when the fallback is taken.
    ''' </summary>
    Public Sub New(dictionary As IDictionary)
        Me._attendShiftID = DataHelper.TryGetValueFromDictionary(dictionary, "AttendShiftID", Long.MinValue)
        Me._employeeID = DataHelper.TryGetValueFromDictionary(dictionary, "EmployeeID", Long.MinValue)
        Me._employeeName = DataHelper.TryGetValueFromDictionary(dictionary, "EmployeeName", String.Empty)
        Me._startTime = DataHelper.TryGetValueFromDictionary(dictionary, "StartTime", MxConstants.DATETIME_NULL)
        Me._endTime = DataHelper.TryGetValueFromDictionary(dictionary, "EndTime", MxConstants.DATETIME_NULL)
        Me._active = DataHelper.TryGetValueFromDictionary(dictionary, "Active", Integer.MinValue)
        Me._source = DataHelper.TryGetValueFromDictionary(dictionary, "Source", String.Empty)
        Me._sourceID = DataHelper.TryGetValueFromDictionary(dictionary, "SourceID", String.Empty)
        Me._rostStartTime = DataHelper.TryGetValueFromDictionary(dictionary, "RostStartTime", MxConstants.DATETIME_NULL)
        Me._rostEndTime = DataHelper.TryGetValueFromDictionary(dictionary, "RostEndTime", MxConstants.DATETIME_NULL)
        Me._payStartTime = DataHelper.TryGetValueFromDictionary(dictionary, "PayStartTime", MxConstants.DATETIME_NULL)
        Me._payEndTime = DataHelper.TryGetValueFromDictionary(dictionary, "PayEndTime", MxConstants.DATETIME_NULL)
        Me._authorised = DataHelper.TryGetValueFromDictionary(dictionary, "Authorised", Integer.MinValue)
        Me._jobID = DataHelper.TryGetValueFromDictionary(dictionary, "JobID", Long.MinValue)
        Me._payRate = DataHelper.TryGetValueFromDictionary(dictionary, "PayRate", Decimal.MinValue)
        Me._entityID = DataHelper.TryGetValueFromDictionary(dictionary, "EntityID", Long.MinValue)
        Me._isSalesRelated = DataHelper.TryGetValueFromDictionary(dictionary, "IsSalesRelated", False)
        Me._salary = DataHelper.TryGetValueFromDictionary(dictionary, "Salary", Decimal.MinValue)
        Me._lastConfirmed = DataHelper.TryGetValueFromDictionary(dictionary, "LastConfirmed", MxConstants.DATETIME_NULL)
        Me._updated = DataHelper.TryGetValueFromDictionary(dictionary, "Updated", Integer.MinValue)
        Me._logged = DataHelper.TryGetValueFromDictionary(dictionary, "Logged", Integer.MinValue)
        Me._info = DataHelper.TryGetValueFromDictionary(dictionary, "Info", String.Empty)
        Me._calculatePayroll = DataHelper.TryGetValueFromDictionary(dictionary, "CalculatePayroll", False)
        Me._editedPunchReasonID = DataHelper.TryGetValueFromDictionary(dictionary, "EditedPunchReasonID", Integer.MinValue)
        NewExtended(dictionary)
    End Sub

    ''' <summary>
    ''' Copies through the property setters, so each value that differs from this new object's
    ''' defaults raises OnPropertyChanged and clears _items. Me.Source is needed because the
    ''' parameter named source hides the Source property in VB's case-insensitive scope; without Me,
    ''' the assignment would target the parameter.
    ''' </summary>
    Public Sub New(source As AttendShift)
        AttendShiftID = source.AttendShiftID
        EmployeeID = source.EmployeeID
        EmployeeName = source.EmployeeName
        StartTime = source.StartTime
        EndTime = source.EndTime
        Active = source.Active
        Me.Source = source.Source
        SourceID = source.SourceID
        RostStartTime = source.RostStartTime
        RostEndTime = source.RostEndTime
        PayStartTime = source.PayStartTime
        PayEndTime = source.PayEndTime
        Authorised = source.Authorised
        JobID = source.JobID
        PayRate = source.PayRate
        EntityID = source.EntityID
        IsSalesRelated = source.IsSalesRelated
        Salary = source.Salary
        LastConfirmed = source.LastConfirmed
        Updated = source.Updated
        Logged = source.Logged
        Info = source.Info
        CalculatePayroll = source.CalculatePayroll
        EditedPunchReasonID = source.EditedPunchReasonID
        ' Copies only NetPayHours and UnpaidBreakHours. Breaks and TotalBreakHours are not copied,
        ' so the new shift keeps the empty break list from its own field initializer.
        NewExtended(source)
    End Sub
#End Region

    ''' <summary>
    ''' The parameterless and full-argument overloads are empty. The row, reader, dictionary and
    ''' copy overloads load the two hour figures that are not among the 24 generated fields.
    ''' </summary>
    Private Sub NewExtended()
    End Sub

    Private Sub NewExtended(attendShiftID As Long, employeeID As Long, employeeName As String, startTime As DateTime, endTime As DateTime, active As Integer, source As String, sourceID As String, rostStartTime As DateTime, rostEndTime As DateTime, payStartTime As DateTime, payEndTime As DateTime, authorised As Integer, jobID As Long, payRate As Decimal, entityID As Long, isSalesRelated As Boolean, salary As Decimal, lastConfirmed As DateTime, updated As Integer, logged As Integer, info As String, calculatePayroll As Boolean, editedPunchReasonID As Integer)
    End Sub

    Private Sub NewExtended(row As DataRow)
        ' 0.0 is a Double literal, so both hours are read as Double with zero as the fallback.
        ' There is no MinValue marker here, so a fallback and a genuine zero cannot be told apart.
        Me.NetPayHours = MxDataUtility.TryGetValueFromRow(row, "NetPayHours", 0.0)
        Me.UnpaidBreakHours = MxDataUtility.TryGetValueFromRow(row, "UnpaidBreakHours", 0.0)
    End Sub

    Private Sub NewExtended(reader As IDataReader)
        ' Reads the same two columns from the reader; the reader constructor relies on this
        ' running before it closes the reader.
        Me.NetPayHours = MxDataUtility.TryGetValueFromReader(reader, "NetPayHours", 0.0)
        Me.UnpaidBreakHours = MxDataUtility.TryGetValueFromReader(reader, "UnpaidBreakHours", 0.0)
    End Sub

    Private Sub NewExtended(dictionary As IDictionary)
        ' Looks up the same two keys in the dictionary, again with a Double zero fallback.
        Me.NetPayHours = MxDataUtility.TryGetValueFromDictionary(dictionary, "NetPayHours", 0.0)
        Me.UnpaidBreakHours = MxDataUtility.TryGetValueFromDictionary(dictionary, "UnpaidBreakHours", 0.0)
    End Sub

    Private Sub NewExtended(source As AttendShift)
        ' Takes both hour values straight from the source object's properties.
        Me.NetPayHours = source.NetPayHours
        Me.UnpaidBreakHours = source.UnpaidBreakHours
    End Sub

    ''' <summary>
    ''' Cache of boxed field values, built on the first Items read. Nothing means either not yet
    ''' built or stale, and every generated setter resets it.
    ''' </summary>
    Private _items As Dictionary(Of String, Object)

    ''' <summary>
    ''' XmlIgnore keeps this derived dictionary out of XML serialization.
    ''' </summary>
    <XmlIgnore()> _
    Public Overrides ReadOnly Property Items As Dictionary(Of String, Object)
        Get
            ' Rebuilt only when Nothing. Dictionary.Add throws on a duplicate key, but a fresh
            ' dictionary filled once with 24 distinct names never hits that. The values are boxed
            ' copies taken at build time, which is why the setters must clear the cache.
            If Me._items Is Nothing Then
                Me._items = New Dictionary(Of String, Object)
                Me._items.Add("AttendShiftID", Me._attendShiftID)
                Me._items.Add("EmployeeID", Me._employeeID)
                Me._items.Add("EmployeeName", Me._employeeName)
                Me._items.Add("StartTime", Me._startTime)
                Me._items.Add("EndTime", Me._endTime)
                Me._items.Add("Active", Me._active)
                Me._items.Add("Source", Me._source)
                Me._items.Add("SourceID", Me._sourceID)
                Me._items.Add("RostStartTime", Me._rostStartTime)
                Me._items.Add("RostEndTime", Me._rostEndTime)
                Me._items.Add("PayStartTime", Me._payStartTime)
                Me._items.Add("PayEndTime", Me._payEndTime)
                Me._items.Add("Authorised", Me._authorised)
                Me._items.Add("JobID", Me._jobID)
                Me._items.Add("PayRate", Me._payRate)
                Me._items.Add("EntityID", Me._entityID)
                Me._items.Add("IsSalesRelated", Me._isSalesRelated)
                Me._items.Add("Salary", Me._salary)
                Me._items.Add("LastConfirmed", Me._lastConfirmed)
                Me._items.Add("Updated", Me._updated)
                Me._items.Add("Logged", Me._logged)
                Me._items.Add("Info", Me._info)
                Me._items.Add("CalculatePayroll", Me._calculatePayroll)
                Me._items.Add("EditedPunchReasonID", Me._editedPunchReasonID)
            End If
            ' The same dictionary instance is returned to every caller until the next flush, so a
            ' caller that edits it changes what ToString shows without touching the fields.
            Return Me._items
        End Get
    End Property

#Region "Empty"
    ''' <summary>
    ''' A single shared instance built on the first read and then reused.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private Shared _empty As AttendShift
    Public Shared ReadOnly Property Empty As AttendShift
        Get
            If AttendShift._empty Is Nothing Then
                ' Starts from the parameterless constructor and then goes through the setters.
                ' Each marker that differs from the type default raises OnPropertyChanged once
                ' during setup; IsSalesRelated and CalculatePayroll are already False, so they
                ' raise nothing.
                AttendShift._empty = New AttendShift
                With AttendShift._empty
                    .AttendShiftID = Long.MinValue
                    .EmployeeID = Long.MinValue
                    .EmployeeName = String.Empty
                    .StartTime = MxConstants.DATETIME_NULL
                    .EndTime = MxConstants.DATETIME_NULL
                    .Active = Int32.MinValue
                    .Source = String.Empty
                    .SourceID = String.Empty
                    .RostStartTime = MxConstants.DATETIME_NULL
                    .RostEndTime = MxConstants.DATETIME_NULL
                    .PayStartTime = MxConstants.DATETIME_NULL
                    .PayEndTime = MxConstants.DATETIME_NULL
                    .Authorised = Int32.MinValue
                    .JobID = Long.MinValue
                    .PayRate = Decimal.MinValue
                    .EntityID = Long.MinValue
                    .IsSalesRelated = False
                    .Salary = Decimal.MinValue
                    .LastConfirmed = MxConstants.DATETIME_NULL
                    .Updated = Int32.MinValue
                    .Logged = Int32.MinValue
                    .Info = String.Empty
                    .CalculatePayroll = False
                    .EditedPunchReasonID = Int32.MinValue
                End With
            End If
            ' Every caller receives this same object, so setting a property on it changes what
            ' every later Empty read returns.
            Return AttendShift._empty
        End Get
    End Property
#End Region


    ''' <summary>
    ''' Returns a list of all the properties and their values in no particular order
    ''' </summary>
    Public Overrides Function ToString() As String
        ' Reads through Items, so calling ToString builds the cache if needed. The fallback text
        ' "null" appears only when the stored object is Nothing, which among these fields can
        ' happen only for the four strings; a Long or Date is boxed and never Nothing. The empty
        ' {1:} specifier formats with the current culture, so a row-loaded shift with no name
        ' prints EmployeeName='null', while Empty prints EmployeeName=''.
        Dim sb As New StringBuilder
        sb.Append("[AttendShift:")
        sb.AppendFormat(" {0}='{1:}'", "AttendShiftID", If(Me.Items("AttendShiftID"), "null"))
        sb.AppendFormat(" {0}='{1:}'", "EmployeeID", If(Me.Items("EmployeeID"), "null"))
        sb.AppendFormat(" {0}='{1:}'", "EmployeeName", If(Me.Items("EmployeeName"), "null"))
        sb.AppendFormat(" {0}='{1:}'", "StartTime", If(Me.Items("StartTime"), "null"))
        sb.AppendFormat(" {0}='{1:}'", "EndTime", If(Me.Items("EndTime"), "null"))
        sb.AppendFormat(" {0}='{1:}'", "Active", If(Me.Items("Active"), "null"))
        sb.AppendFormat(" {0}='{1:}'", "Source", If(Me.Items("Source"), "null"))
        sb.AppendFormat(" {0}='{1:}'", "SourceID", If(Me.Items("SourceID"), "null"))
        sb.AppendFormat(" {0}='{1:}'", "RostStartTime", If(Me.Items("RostStartTime"), "null"))
        sb.AppendFormat(" {0}='{1:}'", "RostEndTime", If(Me.Items("RostEndTime"), "null"))
        sb.AppendFormat(" {0}='{1:}'", "PayStartTime", If(Me.Items("PayStartTime"), "null"))
        sb.AppendFormat(" {0}='{1:}'", "PayEndTime", If(Me.Items("PayEndTime"), "null"))
        sb.AppendFormat(" {0}='{1:}'", "Authorised", If(Me.Items("Authorised"), "null"))
        sb.AppendFormat(" {0}='{1:}'", "JobID", If(Me.Items("JobID"), "null"))
        sb.AppendFormat(" {0}='{1:}'", "PayRate", If(Me.Items("PayRate"), "null"))
        sb.AppendFormat(" {0}='{1:}'", "EntityID", If(Me.Items("EntityID"), "null"))
        sb.AppendFormat(" {0}='{1:}'", "IsSalesRelated", If(Me.Items("IsSalesRelated"), "null"))
        sb.AppendFormat(" {0}='{1:}'", "Salary", If(Me.Items("Salary"), "null"))
        sb.AppendFormat(" {0}='{1:}'", "LastConfirmed", If(Me.Items("LastConfirmed"), "null"))
        sb.AppendFormat(" {0}='{1:}'", "Updated", If(Me.Items("Updated"), "null"))
        sb.AppendFormat(" {0}='{1:}'", "Logged", If(Me.Items("Logged"), "null"))
        sb.AppendFormat(" {0}='{1:}'", "Info", If(Me.Items("Info"), "null"))
        sb.AppendFormat(" {0}='{1:}'", "CalculatePayroll", If(Me.Items("CalculatePayroll"), "null"))
        sb.AppendFormat(" {0}='{1:}'", "EditedPunchReasonID", If(Me.Items("EditedPunchReasonID"), "null"))
        sb.Append("]") ' End
        Return sb.ToString()
    End Function


    Public Shared Function PropertyInformation() As PropertyInfoCollection
        ' Adds the properties by name in the same order as Items. Type.GetProperty returns Nothing
        ' for a name that no longer matches a public property, so renaming a property without
        ' updating its string here passes Nothing to Add.
        Dim infoList As New PropertyInfoCollection
        Dim objType As Type = GetType(AttendShift)
        infoList.Add(objType.GetProperty("AttendShiftID"))
        infoList.Add(objType.GetProperty("EmployeeID"))
        infoList.Add(objType.GetProperty("EmployeeName"))
        infoList.Add(objType.GetProperty("StartTime"))
        infoList.Add(objType.GetProperty("EndTime"))
        infoList.Add(objType.GetProperty("Active"))
        infoList.Add(objType.GetProperty("Source"))
        infoList.Add(objType.GetProperty("SourceID"))
        infoList.Add(objType.GetProperty("RostStartTime"))
        infoList.Add(objType.GetProperty("RostEndTime"))
        infoList.Add(objType.GetProperty("PayStartTime"))
        infoList.Add(objType.GetProperty("PayEndTime"))
        infoList.Add(objType.GetProperty("Authorised"))
        infoList.Add(objType.GetProperty("JobID"))
        infoList.Add(objType.GetProperty("PayRate"))
        infoList.Add(objType.GetProperty("EntityID"))
        infoList.Add(objType.GetProperty("IsSalesRelated"))
        infoList.Add(objType.GetProperty("Salary"))
        infoList.Add(objType.GetProperty("LastConfirmed"))
        infoList.Add(objType.GetProperty("Updated"))
        infoList.Add(objType.GetProperty("Logged"))
        infoList.Add(objType.GetProperty("Info"))
        infoList.Add(objType.GetProperty("CalculatePayroll"))
        infoList.Add(objType.GetProperty("EditedPunchReasonID"))
        Return infoList
    End Function

    Public Shared Function ReaderPropertyInformation() As PropertyInfoCollection
        ' Builds a new collection from PropertyInformation on each call, so both lists name the
        ' same 24 properties and neither includes NetPayHours or UnpaidBreakHours.
        Return PropertyInformation()
    End Function

#End Region


End Class
