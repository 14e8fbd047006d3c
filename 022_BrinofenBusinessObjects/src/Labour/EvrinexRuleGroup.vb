' Holds a set of labour pay-rule settings and checks a list of attendance shifts against
' working-time rules, adding one exception record to the list's ValidationResults for each breach
' found. The settings come from field initializers, a data reader, a dictionary, or the shared
' Empty instance. They are exposed through change-notifying properties and mirrored in a lazily
' built Items dictionary that every setter clears. Validate hands the shift list to the checking
' routine, which makes four independent passes over the valid shifts and sends each breach to
' CreateException. CreateException looks up the entity name and employee details in the
' EntityInformation map, so that map has to be filled before Validate can record any breach.
Imports System.Xml.Serialization
Imports System.Data.SqlTypes

Imports Brinofen.Common.Domain
Imports Brinofen.Configuration.Validation
Imports RENVATEC.Utilities
Imports Brinofen.BusinessObjects.BaseSystem.Rules
Imports Brinofen.BusinessObjects.DepartmentManagement
Imports Brinofen.BusinessObjects.Reporting
Imports Brinofen.BusinessObjects.General
Imports Brinofen.BusinessObjects.Reporting.Helpers
Imports Brinofen.BusinessObjects.Security
Imports Brinofen.BusinessObjects.Employee
Imports Brinofen.BusinessObjects.Jobs
Imports Brinofen.BusinessObjects.TimeManagement

Namespace Labour

    ''' <summary>
    ''' Most numeric settings are only stored and published here. Validate applies exactly two of
    ''' them to shift data: the unpaid-break minutes and the minimum rest hours.
    ''' </summary>
    <Serializable()> _
    Public Class EvrinexRuleGroup
        Inherits RuleGroupBase
        Implements IValidator(Of AttendShiftList)

        ''' <summary>
        ''' Maps an EntityID to the reporting helper that supplies the entity name and user list for
        ''' exception records. CreateException indexes it directly by each shift's EntityID, and the
        ''' same instance is shared with whoever assigned it through EntityInformation.
        ''' </summary>
        Private _entityInfoDictionary As New Dictionary(Of Int64, EvrinexReportingServiceHelper)

        ''' <summary>
        ''' Each default appears four times: in these initializers, in the reader constructor, in
        ''' the dictionary constructor and in Empty. Changing one without the others makes groups
        ''' built by different routes disagree.
        ''' </summary>
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
        Private _overtimeThreshold As Integer = 39
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
        Private _sundayRate As Decimal = 1.33D
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
        Private _oldNightRate As Decimal = 1.45D
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
        Private _newNightRate As Decimal = 1.25D
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
        Private _applyNewNightRateToEmployeesHiredAfter As Date = #11/20/2008#
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
        Private _holidayRate As Decimal = 1D
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
        Private _overtimeRate As Decimal = 1.5D
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
        Private _nightHoursStartTime As Integer = 0
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
        Private _nightHoursDuration As Integer = 7
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
        Private _regularHoursStartTime As Integer = 7
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
        Private _regularHoursDuration As Integer = 17
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
        Private _proportionOfNightHoursWorkedToGetNightRateOnHoliday As Decimal = 0.67D
        ''' <summary>
        ''' 360 minutes is the 6 hours the break check compares against the total hours of a shift.
        ''' </summary>
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
        Private _minutesWorkedForUnpaidBreak As Integer = 360
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
        Private _unpaidBreakLength As Integer = 30
        ''' <summary>
        ''' Compared, widened to Double, against the TotalHours of the gap between adjacent shifts.
        ''' With 11, a gap of 10 h 59 min is flagged and a gap of exactly 11 h is not.
        ''' </summary>
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
        Private _minHoursBetweenShifts As Integer = 11
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
        Private _shiftStartThresholdForNightShift As Integer = 4
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
        Private _sundayHoursStartTime As Integer = 4
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
        Private _sundayHoursDuration As Integer = 20
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
        Private _advancedPayAbsenceReasonID As Integer = 19
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
        Private _advancedPayWindowDays As Integer = 14
        ''' <summary>
        ''' Shared by all instances and assigned only inside Empty, on its first access.
        ''' </summary>
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
        Private Shared _empty As EvrinexRuleGroup

        ''' <summary>
        ''' Cache behind Items. It starts as Nothing, is built on first read and is set back to
        ''' Nothing by every property setter when a value changes.
        ''' </summary>
        Private _items As Dictionary(Of String, Object)


        ''' <summary>
        ''' Each member's EnumDescription attribute carries two strings that CreateException copies
        ''' into Reason and Details, so editing that text changes what the exception rows show. The
        ''' numeric Int16 value itself is not copied onto the exception by this code.
        ''' </summary>
        Private Enum TimeAttendanceExceptionError As Int16
            <EnumDescription("Working Time Act", "No breaks received for shift over 6 hours")>
            WorkWithoutBreak = 1
            <EnumDescription("Working Time Act", "Shift too close to preceeding shift")>
            StaffBreachingWorkingTimeAct = 2
            <EnumDescription("Procedure Control", "Employee did not clock out")>
            StaffFailureToClockInOut = 3
            <EnumDescription("Audit Log", "Manual Intervention to correct clock punches")>
            ManualInterventionByManagerTocorrectclockPunches = 4
        End Enum

        ''' <summary>
        ''' Lookup for the pay master report data 
        ''' </summary>
        <XmlIgnore()> _
        Public Property EntityInformation() As Dictionary(Of Int64, EvrinexReportingServiceHelper)
            Get
                Return _entityInfoDictionary
            End Get
            Set(ByVal value As Dictionary(Of Int64, EvrinexReportingServiceHelper))
                ' Replaces the whole map. The checking routine reads whatever instance is held
                ' here at the moment it runs, and XmlIgnore keeps the map out of XML
                ' serialization.
                _entityInfoDictionary = value
            End Set
        End Property


        ''' <summary>
        ''' A Nothing target counts as valid, and nothing is checked or added. Otherwise the result
        ''' is True only when target.ValidationResults is empty after the checks, so entries already
        ''' in that list before the call also make this return False.
        ''' </summary>
        Public Function Validate(ByVal target As AttendShiftList) As Boolean Implements IValidator(Of AttendShiftList).Validate
            If target Is Nothing Then Return True
            Return GetTimeAndAttendanceExceptionReportData(target.ValidationResults, target)
        End Function


        Private Sub NewExtended(ByVal overtimeThreshold As Integer, ByVal sundayRate As Decimal, ByVal oldNightRate As Decimal, ByVal newNightRate As Decimal, ByVal applyNewNightRateToEmployeesHiredAfter As Date, ByVal holidayRate As Decimal, ByVal overtimeRate As Decimal, ByVal nightHoursStartTime As Integer, ByVal nightHoursDuration As Integer, ByVal regularHoursStartTime As Integer, ByVal regularHoursDuration As Integer, ByVal proportionOfNightHoursWorkedToGetNightRateOnHoliday As Decimal, ByVal minutesWorkedForUnpaidBreak As Integer, ByVal unpaidBreakLength As Integer, ByVal payRoundingInterval As Integer, ByVal payRoundingLimit As Integer, ByVal tradingDayShiftThreshold As Decimal, ByVal minHoursBetweenShifts As Integer, ByVal shiftStartThresholdForNightShift As Integer, ByVal sundayHoursStartTime As Integer, ByVal sundayHoursDuration As Integer)

        End Sub

        ''' <summary>
        ''' Makes four passes over the shifts that FindValidShifts returns: missing break on a long
        ''' shift, too little rest before the next shift, missing clock-out, and manual edits. The
        ''' passes are independent, so one shift can yield several exceptions. They are appended to
        ''' the caller's exceptionList in pass order, not grouped by shift.
        ''' </summary>
        Private Function GetTimeAndAttendanceExceptionReportData(ByVal exceptionList As List(Of ValidationResult), ByVal attendanceList As AttendShiftList) As Boolean
            ' All four passes, and the neighbour pairing in the rest check, use this filtered
            ' list. If a shift in the middle is filtered out, the shifts on either side of it are
            ' compared as neighbours.
            Dim validAttendanceList As AttendShiftList = attendanceList.FindValidShifts

            For Each attendance As AttendShift In validAttendanceList
                With attendance
                    'Only check work with break if pay start and end times are entered
                    If .PayStartTime <> MxConstants.DATETIME_NULL AndAlso .PayEndTime <> MxConstants.DATETIME_NULL Then
                        'Work time over 6 hours 
                        Dim shiftLength As TimeSpan = .PayEndTime.Subtract(.PayStartTime)
                        ' TotalHours keeps fractions, and 360 / 60 gives the Double 6. A shift of
                        ' 5 h 59 min is not flagged; 6 h 0 min is. With 390 minutes (6.5) a
                        ' 6 h 45 min shift is flagged.
                        If shiftLength.TotalHours >= Me.MinutesWorkedForUnpaidBreak / 60 Then
                            'Check for shift with no break to flag as exception
                            If .Breaks Is Nothing OrElse .Breaks.Count = 0 Then
                                ' Breaks being Nothing and Breaks having no entries are treated
                                ' the same way. A single recorded break of any length is enough to
                                ' skip this exception.
                                exceptionList.Add(CreateException(_entityInfoDictionary, attendance, TimeAttendanceExceptionError.WorkWithoutBreak))
                            End If
                        End If
                    End If

                End With
            Next

            'Flag Rest time between shifts separated by less than 11 hours
            For i As Integer = 0 To validAttendanceList.Count - 1
                ' The loop runs to the last index, but this guard makes the final iteration do
                ' nothing because the last shift has no successor. A list of zero or one shift
                ' therefore produces no rest exceptions.
                If i + 1 <= validAttendanceList.Count - 1 Then
                    Dim currentAttendance As AttendShift = validAttendanceList(i)
                    Dim nextAttendance As AttendShift = validAttendanceList(i + 1)
                    ' The range runs from this shift's paid end to the next shift's paid start. It
                    ' is only measured once the employee, entity and ordering tests below pass.
                    Dim timeBetweenShifts As New DateRange(currentAttendance.PayEndTime, nextAttendance.PayStartTime)

                    'Only check the break if pay end times have been entered

                    'If this is the first shift then don't look at break 
                    If currentAttendance.PayEndTime <> MxConstants.DATETIME_NULL AndAlso currentAttendance.EntityID = nextAttendance.EntityID AndAlso currentAttendance.EmployeeID = nextAttendance.EmployeeID AndAlso nextAttendance.PayStartTime >= currentAttendance.PayEndTime Then
                        'Get the amount of time between shifts
                        Dim timeBetweenShiftsSpan As TimeSpan = timeBetweenShifts.Difference()

                        ' With the default of 11, a 9-hour gap is below the threshold and flags
                        ' the shift, while a gap of exactly 11.0 hours is not flagged. The
                        ' exception is attached to nextAttendance, so the later shift's pay times
                        ' become the reported shift times.
                        If timeBetweenShiftsSpan.TotalHours < Me.MinHoursBetweenShifts Then
                            exceptionList.Add(CreateException(_entityInfoDictionary, nextAttendance, TimeAttendanceExceptionError.StaffBreachingWorkingTimeAct))
                        End If
                    End If

                End If
            Next

            ' Uses the clock EndTime, not PayEndTime, so a shift that has pay times entered but no
            ' clock-out punch is still flagged.
            For Each attendance As AttendShift In validAttendanceList
                'If the employee hasn't clocked out
                If attendance.EndTime = MxConstants.DATETIME_NULL Then
                    exceptionList.Add(CreateException(_entityInfoDictionary, attendance, TimeAttendanceExceptionError.StaffFailureToClockInOut))
                End If
            Next

            For Each attendance As AttendShift In validAttendanceList
                ' Only the exact value 1 counts as a manual correction. Any other value of Updated
                ' adds nothing.
                If attendance.Updated = 1 Then
                    exceptionList.Add(CreateException(_entityInfoDictionary, attendance, TimeAttendanceExceptionError.ManualInterventionByManagerTocorrectclockPunches))
                End If
            Next
            ' An empty shift list adds nothing, so the result then depends only on what the
            ' caller's list already held.
            Return (exceptionList.Count = 0)
        End Function

        ''' <summary>
        ''' Builds one report row for a shift and an error kind. Because it is Shared, it works only
        ''' from its arguments: the entity map is passed in rather than read from the instance.
        ''' </summary>
        Private Shared Function CreateException(ByVal entityJobDictionary As Dictionary(Of Int64, EvrinexReportingServiceHelper), ByVal attendance As AttendShift, ByVal exceptionError As TimeAttendanceExceptionError) As TimeAndAttendanceException
            Dim exception As New TimeAndAttendanceException
            With exception
                'Set entity 
                .EntityID = attendance.EntityID

                ' The Dictionary indexer throws KeyNotFoundException when the shift's EntityID has
                ' no entry, so the map needs an entry for every entity that can raise an
                ' exception. The Nothing test below only covers an entry that is stored as
                ' Nothing.
                Dim jobHelper As EvrinexReportingServiceHelper = entityJobDictionary(attendance.EntityID)


                ' Without a helper, EmployeeName, EmployeeNumber and Entity keep whatever a new
                ' TimeAndAttendanceException starts with. EntityID is set either way.
                If jobHelper IsNot Nothing Then
                    'Set Name
                    Dim user As FullUser = If(jobHelper.UserList IsNot Nothing, jobHelper.UserList.FindFirstByEmployeeId(attendance.EmployeeID), Nothing)
                    ' An employee missing from UserList, or a helper with no UserList, leaves the
                    ' name and number unset, but Entity is still filled from the helper.
                    If user IsNot Nothing Then
                        ' First and last name are joined by one space. String.Format turns a
                        ' Nothing part into an empty string, so a missing first name gives a
                        ' leading space.
                        .EmployeeName = String.Format("{0} {1}", user.FirstName, user.LastName)
                        .EmployeeNumber = user.EmployeeNumber
                    End If
                    'Employer 
                    .Entity = jobHelper.EntityName
                End If

                ' Both fields are cleared first so that only real times are copied below. A time
                ' equal to DATETIME_NULL leaves the matching field as Nothing.
                .ShiftStart = Nothing
                .ShiftEnd = Nothing

                'Use clock times as the shift times if the clock out exception is raised
                If exceptionError = TimeAttendanceExceptionError.StaffFailureToClockInOut Then
                    ' This error is raised only by the clock-out pass, which runs only when
                    ' EndTime is DATETIME_NULL. ShiftEnd therefore always stays Nothing here, and
                    ' only the clock-in time is reported.
                    If attendance.StartTime <> MxConstants.DATETIME_NULL Then .ShiftStart = attendance.StartTime
                    If attendance.EndTime <> MxConstants.DATETIME_NULL Then .ShiftEnd = attendance.EndTime

                    'Use pay times as the shift times for everything else
                Else
                    ' Break, rest and manual-edit exceptions report pay times. For the rest
                    ' exception these are the later shift's times, because that is the shift
                    ' passed in.
                    If attendance.PayStartTime <> MxConstants.DATETIME_NULL Then .ShiftStart = attendance.PayStartTime
                    If attendance.PayEndTime <> MxConstants.DATETIME_NULL Then .ShiftEnd = attendance.PayEndTime
                End If

                'Add in reasons
                .Reason = EnumUtils(Of TimeAttendanceExceptionError).GetDescription(exceptionError)
                .Details = EnumUtils(Of TimeAttendanceExceptionError).GetExtendedDescription(exceptionError)
                ' Every exception gets the same ResultType whichever rule raised it. The rule can
                ' be told apart only by Reason and Details.
                .Type = ValidationResult.ResultType.TimeAndAttendanceException
                ' Message repeats Details, so both carry the same text.
                .Message = .Details
            End With
            Return exception
        End Function

        ''' <summary>
        ''' Adds nothing. The working-time checks in this class are applied only through Validate.
        ''' </summary>
        Public Overrides Sub AddDefaultPolicy()
        End Sub

        ''' <summary>
        ''' The parameterless NewExtended has an empty body, so a group built this way holds exactly
        ''' the field initializer defaults and an empty EntityInformation map.
        ''' </summary>
        Public Sub New()
            Call NewExtended()
        End Sub


        ''' <summary>
        ''' Assigns the fields directly instead of through the properties, so no property-change
        ''' notification fires. Items is still unbuilt and reflects these values when first read.
        ''' The arguments are positional and many share a type, so swapping two Integer or Decimal
        ''' arguments still compiles.
        ''' </summary>
        Public Sub New(ByVal overtimeThreshold As Integer, ByVal sundayRate As Decimal, ByVal oldNightRate As Decimal, ByVal newNightRate As Decimal, ByVal applyNewNightRateToEmployeesHiredAfter As Date, ByVal holidayRate As Decimal, ByVal overtimeRate As Decimal, ByVal nightHoursStartTime As Integer, ByVal nightHoursDuration As Integer, ByVal regularHoursStartTime As Integer, ByVal regularHoursDuration As Integer, ByVal proportionOfNightHoursWorkedToGetNightRateOnHoliday As Decimal, ByVal minutesWorkedForUnpaidBreak As Integer, ByVal unpaidBreakLength As Integer, ByVal minHoursBetweenShifts As Integer, ByVal shiftStartThresholdForNightShift As Integer, ByVal sundayHoursStartTime As Integer, ByVal sundayHoursDuration As Integer, ByVal advancedPayAbsenceReasonID As Integer, ByVal advancedPayWindowDays As Integer)

            _overtimeThreshold = overtimeThreshold
            _sundayRate = sundayRate
            _oldNightRate = oldNightRate
            _newNightRate = newNightRate
            _applyNewNightRateToEmployeesHiredAfter = applyNewNightRateToEmployeesHiredAfter
            _holidayRate = holidayRate
            _overtimeRate = overtimeRate
            _nightHoursStartTime = nightHoursStartTime
            _nightHoursDuration = nightHoursDuration
            _regularHoursStartTime = regularHoursStartTime
            _regularHoursDuration = regularHoursDuration
            _proportionOfNightHoursWorkedToGetNightRateOnHoliday = proportionOfNightHoursWorkedToGetNightRateOnHoliday
            _minutesWorkedForUnpaidBreak = minutesWorkedForUnpaidBreak
            _unpaidBreakLength = unpaidBreakLength
            _minHoursBetweenShifts = minHoursBetweenShifts
            _shiftStartThresholdForNightShift = shiftStartThresholdForNightShift
            _sundayHoursStartTime = sundayHoursStartTime
            _sundayHoursDuration = sundayHoursDuration
            _advancedPayAbsenceReasonID = advancedPayAbsenceReasonID
            _advancedPayWindowDays = advancedPayWindowDays
        End Sub

        Public Sub New(ByVal reader As System.Data.IDataReader)
            ' Passes True, so the reader is closed once this row has been read.
            MyClass.New(reader, True)
        End Sub

        ''' <summary>
        ''' Reads one row's columns by name. Each column name matches the property and Items key,
        ''' and each third argument repeats the field initializer default. Pass closeAfterRead as
        ''' False to keep the reader open for further rows, for example when building one group per
        ''' row.
        ''' </summary>
        Public Sub New(ByVal reader As System.Data.IDataReader, ByVal closeAfterRead As Boolean)
            _overtimeThreshold = MxDataUtility.TryGetValueFromReader(Of Integer)(reader, "OvertimeThreshold", 39)
            _sundayRate = MxDataUtility.TryGetValueFromReader(Of Decimal)(reader, "SundayRate", 1.33D)
            _oldNightRate = MxDataUtility.TryGetValueFromReader(Of Decimal)(reader, "OldNightRate", 1.45D)
            _newNightRate = MxDataUtility.TryGetValueFromReader(Of Decimal)(reader, "NewNightRate", 1.25D)
            _applyNewNightRateToEmployeesHiredAfter = MxDataUtility.TryGetValueFromReader(Of Date)(reader, "ApplyNewNightRateToEmployeesHiredAfter", #11/20/2008#)
            _holidayRate = MxDataUtility.TryGetValueFromReader(Of Decimal)(reader, "HolidayRate", 1D)
            _overtimeRate = MxDataUtility.TryGetValueFromReader(Of Decimal)(reader, "OvertimeRate", 1.5D)
            _nightHoursStartTime = MxDataUtility.TryGetValueFromReader(Of Integer)(reader, "NightHoursStartTime", 0)
            _nightHoursDuration = MxDataUtility.TryGetValueFromReader(Of Integer)(reader, "NightHoursDuration", 7)
            _regularHoursStartTime = MxDataUtility.TryGetValueFromReader(Of Integer)(reader, "RegularHoursStartTime", 7)
            _regularHoursDuration = MxDataUtility.TryGetValueFromReader(Of Integer)(reader, "RegularHoursDuration", 17)
            _proportionOfNightHoursWorkedToGetNightRateOnHoliday = MxDataUtility.TryGetValueFromReader(Of Decimal)(reader, "ProportionOfNightHoursWorkedToGetNightRateOnHoliday", 0.67D)
            _minutesWorkedForUnpaidBreak = MxDataUtility.TryGetValueFromReader(Of Integer)(reader, "MinutesWorkedForUnpaidBreak", 360)
            _unpaidBreakLength = MxDataUtility.TryGetValueFromReader(Of Integer)(reader, "UnpaidBreakLength", 30)
            _minHoursBetweenShifts = MxDataUtility.TryGetValueFromReader(Of Integer)(reader, "MinHoursBetweenShifts", 11)
            _shiftStartThresholdForNightShift = MxDataUtility.TryGetValueFromReader(Of Integer)(reader, "ShiftStartThresholdForNightShift", 4)
            _sundayHoursStartTime = MxDataUtility.TryGetValueFromReader(Of Integer)(reader, "SundayHoursStartTime", 4)
            _sundayHoursDuration = MxDataUtility.TryGetValueFromReader(Of Integer)(reader, "SundayHoursDuration", 20)
            _advancedPayAbsenceReasonID = MxDataUtility.TryGetValueFromReader(Of Integer)(reader, "AdvancedPayAbsenceReasonID", 19)
            _advancedPayWindowDays = MxDataUtility.TryGetValueFromReader(Of Integer)(reader, "AdvancedPayWindowDays", 14)
            ' Runs before the reader is closed, so any reading done by this hook still has the row
            ' available. The overload taking a reader has an empty body.
            Call NewExtended(reader)
            If (closeAfterRead) Then
                reader.Close()
            End If
        End Sub

        ''' <summary>
        ''' Uses the same key names and fallback values as the reader constructor, taken from an
        ''' IDictionary instead of a row.
        ''' </summary>
        Public Sub New(ByVal dictionary As IDictionary)
            _overtimeThreshold = MxDataUtility.TryGetValueFromDictionary(Of Integer)(dictionary, "OvertimeThreshold", 39)
            _sundayRate = MxDataUtility.TryGetValueFromDictionary(Of Decimal)(dictionary, "SundayRate", 1.33D)
            _oldNightRate = MxDataUtility.TryGetValueFromDictionary(Of Decimal)(dictionary, "OldNightRate", 1.45D)
            _newNightRate = MxDataUtility.TryGetValueFromDictionary(Of Decimal)(dictionary, "NewNightRate", 1.25D)
            _applyNewNightRateToEmployeesHiredAfter = MxDataUtility.TryGetValueFromDictionary(Of Date)(dictionary, "ApplyNewNightRateToEmployeesHiredAfter", #11/20/2008#)
            _holidayRate = MxDataUtility.TryGetValueFromDictionary(Of Decimal)(dictionary, "HolidayRate", 1D)
            _overtimeRate = MxDataUtility.TryGetValueFromDictionary(Of Decimal)(dictionary, "OvertimeRate", 1.5D)
            _nightHoursStartTime = MxDataUtility.TryGetValueFromDictionary(Of Integer)(dictionary, "NightHoursStartTime", 0)
            _nightHoursDuration = MxDataUtility.TryGetValueFromDictionary(Of Integer)(dictionary, "NightHoursDuration", 7)
            _regularHoursStartTime = MxDataUtility.TryGetValueFromDictionary(Of Integer)(dictionary, "RegularHoursStartTime", 7)
            _regularHoursDuration = MxDataUtility.TryGetValueFromDictionary(Of Integer)(dictionary, "RegularHoursDuration", 17)
            _proportionOfNightHoursWorkedToGetNightRateOnHoliday = MxDataUtility.TryGetValueFromDictionary(Of Decimal)(dictionary, "ProportionOfNightHoursWorkedToGetNightRateOnHoliday", 0.67D)
            _minutesWorkedForUnpaidBreak = MxDataUtility.TryGetValueFromDictionary(Of Integer)(dictionary, "MinutesWorkedForUnpaidBreak", 360)
            _unpaidBreakLength = MxDataUtility.TryGetValueFromDictionary(Of Integer)(dictionary, "UnpaidBreakLength", 30)
            _minHoursBetweenShifts = MxDataUtility.TryGetValueFromDictionary(Of Integer)(dictionary, "MinHoursBetweenShifts", 11)
            _shiftStartThresholdForNightShift = MxDataUtility.TryGetValueFromDictionary(Of Integer)(dictionary, "ShiftStartThresholdForNightShift", 4)
            _sundayHoursStartTime = MxDataUtility.TryGetValueFromDictionary(Of Integer)(dictionary, "SundayHoursStartTime", 4)
            _sundayHoursDuration = MxDataUtility.TryGetValueFromDictionary(Of Integer)(dictionary, "SundayHoursDuration", 20)
            _advancedPayAbsenceReasonID = MxDataUtility.TryGetValueFromDictionary(Of Integer)(dictionary, "AdvancedPayAbsenceReasonID", 19)
            _advancedPayWindowDays = MxDataUtility.TryGetValueFromDictionary(Of Integer)(dictionary, "AdvancedPayWindowDays", 14)
            ' Runs after all the fields above are set, so anything InitFromDictionary assigns
            ' takes precedence over the values read here.
            Call NewExtended(dictionary)
        End Sub

        Private Sub NewExtended()
        End Sub

        Private Sub NewExtended(ByVal reader As System.Data.IDataReader)
        End Sub

        Private Sub NewExtended(ByVal dictionary As IDictionary)
            InitFromDictionary(dictionary)
        End Sub


#Region " Public Properties "


#Region " Business Properties and Methods "

        Public Overridable Property OvertimeThreshold() As Integer
            Get
                Return _overtimeThreshold
            End Get
            Set(ByVal value As Integer)
                ' The fields are value types, so CObj never yields Nothing, and the first and
                ' third tests are always False. The setter acts only when Equals reports a
                ' different value. For example, setting 39 on a group already at 39 raises no
                ' notification and keeps the cached Items.
                If (CObj(_overtimeThreshold) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse (CObj(value) IsNot Nothing AndAlso Not _overtimeThreshold.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_overtimeThreshold) IsNot Nothing) Then
                    _overtimeThreshold = value
                    Me.OnPropertyChanged("OvertimeThreshold")
                    ' Dropping the cache makes the next read of Items rebuild it with the new
                    ' value. Every setter in this region follows the same pattern, so a new
                    ' setting needs this line too.
                    _items = Nothing
                End If
            End Set
        End Property

        Public Overridable Property SundayRate() As Decimal
            Get
                Return _sundayRate
            End Get
            Set(ByVal value As Decimal)
                ' Decimal.Equals compares numeric value, so setting 1.330 on a group holding 1.33
                ' counts as unchanged and raises no notification.
                If (CObj(_sundayRate) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse (CObj(value) IsNot Nothing AndAlso Not _sundayRate.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_sundayRate) IsNot Nothing) Then
                    _sundayRate = value
                    Me.OnPropertyChanged("SundayRate")
                    _items = Nothing
                End If
            End Set
        End Property

        Public Overridable Property OldNightRate() As Decimal
            Get
                Return _oldNightRate
            End Get
            Set(ByVal value As Decimal)
                If (CObj(_oldNightRate) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse (CObj(value) IsNot Nothing AndAlso Not _oldNightRate.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_oldNightRate) IsNot Nothing) Then
                    _oldNightRate = value
                    Me.OnPropertyChanged("OldNightRate")
                    _items = Nothing
                End If
            End Set
        End Property

        Public Overridable Property NewNightRate() As Decimal
            Get
                Return _newNightRate
            End Get
            Set(ByVal value As Decimal)
                If (CObj(_newNightRate) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse (CObj(value) IsNot Nothing AndAlso Not _newNightRate.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_newNightRate) IsNot Nothing) Then
                    _newNightRate = value
                    Me.OnPropertyChanged("NewNightRate")
                    _items = Nothing
                End If
            End Set
        End Property

        Public Overridable Property ApplyNewNightRateToEmployeesHiredAfter() As Date
            Get
                Return _applyNewNightRateToEmployeesHiredAfter
            End Get
            Set(ByVal value As Date)
                ' Date.Equals compares ticks only, so a value that differs only in its Kind is
                ' treated as unchanged.
                If (CObj(_applyNewNightRateToEmployeesHiredAfter) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse (CObj(value) IsNot Nothing AndAlso Not _applyNewNightRateToEmployeesHiredAfter.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_applyNewNightRateToEmployeesHiredAfter) IsNot Nothing) Then
                    _applyNewNightRateToEmployeesHiredAfter = value
                    Me.OnPropertyChanged("ApplyNewNightRateToEmployeesHiredAfter")
                    _items = Nothing
                End If
            End Set
        End Property

        Public Overridable Property HolidayRate() As Decimal
            Get
                Return _holidayRate
            End Get
            Set(ByVal value As Decimal)
                If (CObj(_holidayRate) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse (CObj(value) IsNot Nothing AndAlso Not _holidayRate.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_holidayRate) IsNot Nothing) Then
                    _holidayRate = value
                    Me.OnPropertyChanged("HolidayRate")
                    _items = Nothing
                End If
            End Set
        End Property

        Public Overridable Property OvertimeRate() As Decimal
            Get
                Return _overtimeRate
            End Get
            Set(ByVal value As Decimal)
                If (CObj(_overtimeRate) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse (CObj(value) IsNot Nothing AndAlso Not _overtimeRate.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_overtimeRate) IsNot Nothing) Then
                    _overtimeRate = value
                    Me.OnPropertyChanged("OvertimeRate")
                    _items = Nothing
                End If
            End Set
        End Property

        Public Overridable Property NightHoursStartTime() As Integer
            Get
                Return _nightHoursStartTime
            End Get
            Set(ByVal value As Integer)
                If (CObj(_nightHoursStartTime) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse (CObj(value) IsNot Nothing AndAlso Not _nightHoursStartTime.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_nightHoursStartTime) IsNot Nothing) Then
                    _nightHoursStartTime = value
                    Me.OnPropertyChanged("NightHoursStartTime")
                    _items = Nothing
                End If
            End Set
        End Property

        Public Overridable Property NightHoursDuration() As Integer
            Get
                Return _nightHoursDuration
            End Get
            Set(ByVal value As Integer)
                If (CObj(_nightHoursDuration) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse (CObj(value) IsNot Nothing AndAlso Not _nightHoursDuration.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_nightHoursDuration) IsNot Nothing) Then
                    _nightHoursDuration = value
                    Me.OnPropertyChanged("NightHoursDuration")
                    _items = Nothing
                End If
            End Set
        End Property

        Public Overridable Property RegularHoursStartTime() As Integer
            Get
                Return _regularHoursStartTime
            End Get
            Set(ByVal value As Integer)
                If (CObj(_regularHoursStartTime) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse (CObj(value) IsNot Nothing AndAlso Not _regularHoursStartTime.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_regularHoursStartTime) IsNot Nothing) Then
                    _regularHoursStartTime = value
                    Me.OnPropertyChanged("RegularHoursStartTime")
                    _items = Nothing
                End If
            End Set
        End Property

        Public Overridable Property RegularHoursDuration() As Integer
            Get
                Return _regularHoursDuration
            End Get
            Set(ByVal value As Integer)
                If (CObj(_regularHoursDuration) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse (CObj(value) IsNot Nothing AndAlso Not _regularHoursDuration.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_regularHoursDuration) IsNot Nothing) Then
                    _regularHoursDuration = value
                    Me.OnPropertyChanged("RegularHoursDuration")
                    _items = Nothing
                End If
            End Set
        End Property

        Public Overridable Property ProportionOfNightHoursWorkedToGetNightRateOnHoliday() As Decimal
            Get
                Return _proportionOfNightHoursWorkedToGetNightRateOnHoliday
            End Get
            Set(ByVal value As Decimal)
                If (CObj(_proportionOfNightHoursWorkedToGetNightRateOnHoliday) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse (CObj(value) IsNot Nothing AndAlso Not _proportionOfNightHoursWorkedToGetNightRateOnHoliday.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_proportionOfNightHoursWorkedToGetNightRateOnHoliday) IsNot Nothing) Then
                    _proportionOfNightHoursWorkedToGetNightRateOnHoliday = value
                    Me.OnPropertyChanged("ProportionOfNightHoursWorkedToGetNightRateOnHoliday")
                    _items = Nothing
                End If
            End Set
        End Property

        Public Overridable Property MinutesWorkedForUnpaidBreak() As Integer
            Get
                Return _minutesWorkedForUnpaidBreak
            End Get
            Set(ByVal value As Integer)
                ' Read by the break check on every Validate call, so a change applies to the next
                ' validation without rebuilding the group. The check divides it by 60, so 45 means
                ' 0.75 hours.
                If (CObj(_minutesWorkedForUnpaidBreak) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse (CObj(value) IsNot Nothing AndAlso Not _minutesWorkedForUnpaidBreak.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_minutesWorkedForUnpaidBreak) IsNot Nothing) Then
                    _minutesWorkedForUnpaidBreak = value
                    Me.OnPropertyChanged("MinutesWorkedForUnpaidBreak")
                    _items = Nothing
                End If
            End Set
        End Property

        Public Overridable Property UnpaidBreakLength() As Integer
            Get
                Return _unpaidBreakLength
            End Get
            Set(ByVal value As Integer)
                If (CObj(_unpaidBreakLength) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse (CObj(value) IsNot Nothing AndAlso Not _unpaidBreakLength.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_unpaidBreakLength) IsNot Nothing) Then
                    _unpaidBreakLength = value
                    Me.OnPropertyChanged("UnpaidBreakLength")
                    _items = Nothing
                End If
            End Set
        End Property

        Public Overridable Property MinHoursBetweenShifts() As Integer
            Get
                Return _minHoursBetweenShifts
            End Get
            Set(ByVal value As Integer)
                ' Read by the rest check on every Validate call, so a change applies from the next
                ' validation onward.
                If (CObj(_minHoursBetweenShifts) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse (CObj(value) IsNot Nothing AndAlso Not _minHoursBetweenShifts.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_minHoursBetweenShifts) IsNot Nothing) Then
                    _minHoursBetweenShifts = value
                    Me.OnPropertyChanged("MinHoursBetweenShifts")
                    _items = Nothing
                End If
            End Set
        End Property

        Public Overridable Property ShiftStartThresholdForNightShift() As Integer
            Get
                Return _shiftStartThresholdForNightShift
            End Get
            Set(ByVal value As Integer)
                If (CObj(_shiftStartThresholdForNightShift) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse (CObj(value) IsNot Nothing AndAlso Not _shiftStartThresholdForNightShift.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_shiftStartThresholdForNightShift) IsNot Nothing) Then
                    _shiftStartThresholdForNightShift = value
                    Me.OnPropertyChanged("ShiftStartThresholdForNightShift")
                    _items = Nothing
                End If
            End Set
        End Property

        Public Overridable Property SundayHoursStartTime() As Integer
            Get
                Return _sundayHoursStartTime
            End Get
            Set(ByVal value As Integer)
                If (CObj(_sundayHoursStartTime) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse (CObj(value) IsNot Nothing AndAlso Not _sundayHoursStartTime.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_sundayHoursStartTime) IsNot Nothing) Then
                    _sundayHoursStartTime = value
                    Me.OnPropertyChanged("SundayHoursStartTime")
                    _items = Nothing
                End If
            End Set
        End Property

        Public Overridable Property SundayHoursDuration() As Integer
            Get
                Return _sundayHoursDuration
            End Get
            Set(ByVal value As Integer)
                If (CObj(_sundayHoursDuration) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse (CObj(value) IsNot Nothing AndAlso Not _sundayHoursDuration.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_sundayHoursDuration) IsNot Nothing) Then
                    _sundayHoursDuration = value
                    Me.OnPropertyChanged("SundayHoursDuration")
                    _items = Nothing
                End If
            End Set
        End Property

        Public Overridable Property AdvancedPayAbsenceReasonID() As Integer
            Get
                Return _advancedPayAbsenceReasonID
            End Get
            Set(ByVal value As Integer)
                If (CObj(_advancedPayAbsenceReasonID) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse (CObj(value) IsNot Nothing AndAlso Not _advancedPayAbsenceReasonID.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_advancedPayAbsenceReasonID) IsNot Nothing) Then
                    _advancedPayAbsenceReasonID = value
                    Me.OnPropertyChanged("AdvancedPayAbsenceReasonID")
                    _items = Nothing
                End If
            End Set
        End Property

        Public Overridable Property AdvancedPayWindowDays() As Integer
            Get
                Return _advancedPayWindowDays
            End Get
            Set(ByVal value As Integer)
                If (CObj(_advancedPayWindowDays) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse (CObj(value) IsNot Nothing AndAlso Not _advancedPayWindowDays.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_advancedPayWindowDays) IsNot Nothing) Then
                    _advancedPayWindowDays = value
                    Me.OnPropertyChanged("AdvancedPayWindowDays")
                    _items = Nothing
                End If
            End Set
        End Property

        <XmlIgnore()> _
        Public Overrides ReadOnly Property Items() As Dictionary(Of String, Object)
            Get
                ' Built on the first read after construction, or after any setter cleared it. The
                ' keys are the same names the reader and dictionary constructors look up, and the
                ' order matches PropertyInformation.
                If _items Is Nothing Then

                    _items = New Dictionary(Of String, Object)

                    ' The values are boxed copies taken at build time. Assigning a field directly
                    ' without clearing _items leaves the old values here. The constructors can
                    ' skip clearing it because it starts as Nothing.
                    _items.Add("OvertimeThreshold", _overtimeThreshold)
                    _items.Add("SundayRate", _sundayRate)
                    _items.Add("OldNightRate", _oldNightRate)
                    _items.Add("NewNightRate", _newNightRate)
                    _items.Add("ApplyNewNightRateToEmployeesHiredAfter", _applyNewNightRateToEmployeesHiredAfter)
                    _items.Add("HolidayRate", _holidayRate)
                    _items.Add("OvertimeRate", _overtimeRate)
                    _items.Add("NightHoursStartTime", _nightHoursStartTime)
                    _items.Add("NightHoursDuration", _nightHoursDuration)
                    _items.Add("RegularHoursStartTime", _regularHoursStartTime)
                    _items.Add("RegularHoursDuration", _regularHoursDuration)
                    _items.Add("ProportionOfNightHoursWorkedToGetNightRateOnHoliday", _proportionOfNightHoursWorkedToGetNightRateOnHoliday)
                    _items.Add("MinutesWorkedForUnpaidBreak", _minutesWorkedForUnpaidBreak)
                    _items.Add("UnpaidBreakLength", _unpaidBreakLength)
                    _items.Add("MinHoursBetweenShifts", _minHoursBetweenShifts)
                    _items.Add("ShiftStartThresholdForNightShift", _shiftStartThresholdForNightShift)
                    _items.Add("SundayHoursStartTime", _sundayHoursStartTime)
                    _items.Add("SundayHoursDuration", _sundayHoursDuration)
                    _items.Add("AdvancedPayAbsenceReasonID", _advancedPayAbsenceReasonID)
                    _items.Add("AdvancedPayWindowDays", _advancedPayWindowDays)

                End If

                ' The same dictionary instance is returned until a setter clears it, so a caller
                ' that adds or changes entries alters the cached map that later callers see.
                Return _items
            End Get
        End Property


#End Region


#End Region


#Region " Public Shared Properties "

        Public Shared ReadOnly Property Empty() As EvrinexRuleGroup
            Get
                If _empty Is Nothing Then
                    _empty = New EvrinexRuleGroup()
                    ' Each assignment equals the field initializer default on a freshly built
                    ' group, so every setter finds Equals true and raises no notification. These
                    ' lines only restate the defaults.
                    With _empty
                        .OvertimeThreshold = 39
                        .SundayRate = 1.33D
                        .OldNightRate = 1.45D
                        .NewNightRate = 1.25D
                        .ApplyNewNightRateToEmployeesHiredAfter = #11/20/2008#
                        .HolidayRate = 1D
                        .OvertimeRate = 1.5D
                        .NightHoursStartTime = 0
                        .NightHoursDuration = 7
                        .RegularHoursStartTime = 7
                        .RegularHoursDuration = 17
                        .ProportionOfNightHoursWorkedToGetNightRateOnHoliday = 0.67D
                        .MinutesWorkedForUnpaidBreak = 360
                        .UnpaidBreakLength = 30
                        .MinHoursBetweenShifts = 11
                        .ShiftStartThresholdForNightShift = 4
                        .SundayHoursStartTime = 4
                        .SundayHoursDuration = 20
                        .AdvancedPayAbsenceReasonID = 19
                        .AdvancedPayWindowDays = 14
                    End With
                End If
                ' Every caller gets the same instance, so changing a property on it changes what
                ' Empty returns for the rest of the process.
                Return _empty
            End Get
        End Property


        ''' <summary>
        ''' Builds a new collection on each call, looking up each property by name in the same order
        ''' as Items. Type.GetProperty returns Nothing for a name with no public property, so a
        ''' renamed property passes Nothing to Add instead of failing here.
        ''' </summary>
        Public Shared Function PropertyInformation() As PropertyInfoCollection

            Dim collection As New PropertyInfoCollection
            Dim groupType As Type = GetType(EvrinexRuleGroup)
            collection.Add(groupType.GetProperty("OvertimeThreshold"))
            collection.Add(groupType.GetProperty("SundayRate"))
            collection.Add(groupType.GetProperty("OldNightRate"))
            collection.Add(groupType.GetProperty("NewNightRate"))
            collection.Add(groupType.GetProperty("ApplyNewNightRateToEmployeesHiredAfter"))
            collection.Add(groupType.GetProperty("HolidayRate"))
            collection.Add(groupType.GetProperty("OvertimeRate"))
            collection.Add(groupType.GetProperty("NightHoursStartTime"))
            collection.Add(groupType.GetProperty("NightHoursDuration"))
            collection.Add(groupType.GetProperty("RegularHoursStartTime"))
            collection.Add(groupType.GetProperty("RegularHoursDuration"))
            collection.Add(groupType.GetProperty("ProportionOfNightHoursWorkedToGetNightRateOnHoliday"))
            collection.Add(groupType.GetProperty("MinutesWorkedForUnpaidBreak"))
            collection.Add(groupType.GetProperty("UnpaidBreakLength"))
            collection.Add(groupType.GetProperty("MinHoursBetweenShifts"))
            collection.Add(groupType.GetProperty("ShiftStartThresholdForNightShift"))
            collection.Add(groupType.GetProperty("SundayHoursStartTime"))
            collection.Add(groupType.GetProperty("SundayHoursDuration"))
            collection.Add(groupType.GetProperty("AdvancedPayAbsenceReasonID"))
            collection.Add(groupType.GetProperty("AdvancedPayWindowDays"))
            Return collection

        End Function


        ''' <summary>
        ''' Shadows hides the inherited shared member of the same name, so calls through
        ''' EvrinexRuleGroup get this list. It returns the same properties as PropertyInformation,
        ''' matching the reader constructor, which reads every one of them.
        ''' </summary>
        Public Shared Shadows Function ReaderPropertyInformation() As PropertyInfoCollection

            Return PropertyInformation()

        End Function


#End Region


    End Class


End Namespace
