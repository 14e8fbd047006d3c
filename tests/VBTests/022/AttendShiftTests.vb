Imports Brinofen.BusinessObjects
Imports Brinofen.BusinessObjects.Labour
Imports Xunit

Public Class AttendShiftTests

    ''' <summary>
    ''' {0} fills PayStartTime, and {1} fills both PayEndTime and EndTime; every row is employee 3
    ''' and job 7 at entity 12.
    ''' </summary>
    Private Const ShiftColumns As String = "SELECT 3 AS EmployeeID, 7 AS JobID, 12 AS EntityID, '{0}' AS PayStartTime, '{1}' AS PayEndTime, '{1}' AS EndTime, 0 AS Updated"

    <Fact>
    Public Sub AWorkedShiftOfMoreThanADay_IsLeftOutOfTheValidShifts()
        Dim shifts As New AttendShiftList()
        For Each payTimes As String() In {({"2024-03-04 09:00", "2024-03-04 17:00"}), ({"2024-03-04 09:00", "2024-03-05 21:00"})}
            ' The String() pair is passed as String.Format's ParamArray itself, so its two
            ' elements fill {0} and {1}.
            Dim reader As IDataReader = Query(String.Format(ShiftColumns, payTimes))
            reader.Read()
            shifts.Add(New WorkedShift(reader))
        Next

        ' Only the 8-hour shift is valid; the second runs 36 hours, past the one-day limit.
        Assert.Equal({shifts(0)}, shifts.FindValidShifts())
        Assert.Equal("Shift is greater than 1 day(s).", Assert.Single(shifts(1).ValidationErrors).Text)
    End Sub

    <Fact>
    Public Sub TheExceptionReport_TakesItsBreakAndRestThresholdsFromTheGroup_AndCountsPartHours()
        Dim group As EvrinexRuleGroup = Assert.Single(New EvrinexRuleGroupList(Query("SELECT 390 AS MinutesWorkedForUnpaidBreak, 12 AS MinHoursBetweenShifts")))
        ' Entity 12 is the EntityID that every shift row carries.
        group.EntityInformation(12) = New EvrinexReportingServiceHelper With {.EntityName = "Store 12"}
        ' 6 h 45 min without a break, then 6 h 20 min after 11 h 30 min of rest.
        Dim shifts As New AttendShiftList(Query(String.Format(ShiftColumns, "2024-03-04 06:00", "2024-03-04 12:45") &
            " UNION ALL " & String.Format(ShiftColumns, "2024-03-05 00:15", "2024-03-05 06:35")))

        ' 6 h 45 min is 405 minutes, over the group's 390, and 11 h 30 min of rest is under its 12
        ' hours, so both checks fire and fractions of an hour count.
        Assert.False(group.Validate(shifts))
        Assert.Equal({Tuple.Create("No breaks received for shift over 6 hours", #3/4/2024 6:00:00 AM#), Tuple.Create("Shift too close to preceeding shift", #3/5/2024 12:15:00 AM#)},
            shifts.ValidationResults.Cast(Of TimeAndAttendanceException)().Select(Function(e) Tuple.Create(e.Details, e.ShiftStart.Value)))
    End Sub

End Class
