Imports System.Data
Imports System.Globalization
Imports Brinofen.BusinessObjects
Imports Brinofen.BusinessObjects.Labour
Imports RENVATEC.Utilities
Imports Xunit

Public Class LabourPayTests

    ''' <summary>
    ''' Runs the literal SELECT through Query to get a one-row reader, moves onto that row and
    ''' builds the shift from its columns. Invariant culture keeps NetPayHours written with a dot,
    ''' so the SQL parses under any thread culture.
    ''' </summary>
    Private Shared Function ShiftFromDatabase(payStart As String, payEnd As String, netPayHours As Double) As AttendShift
        Dim reader As IDataReader = Query(String.Format(CultureInfo.InvariantCulture,
            "SELECT 5 AS AttendShiftID, '{0}' AS PayStartTime, '{1}' AS PayEndTime, {2} AS NetPayHours", payStart, payEnd, netPayHours))
        ' Read must come first: the AttendShift constructor reads the current row, and a fresh
        ' reader sits before it.
        reader.Read()
        Return New AttendShift(reader, True)
    End Function

    <Fact>
    Public Sub AShiftsNetHoursAreAllocatedOnce_ToTheTradingDayCappedToThePayPeriod()
        Dim days As New MxDayList From {New MxDay With {.DayOpen = #3/4/2024 6:00:00 AM#, .DayClose = #3/5/2024 2:00:00 AM#, .CalendarDay = #3/4/2024#}}
        Dim pays As New LabourPayCollection()
        ' The trading day closes at 2 AM the next morning, but the pay period ends at that
        ' midnight. The assertions below expect TradingDayRange to end at the period's end, not at
        ' DayClose.
        pays.InitialiseFromMxDayAndJobs(12, days, New List(Of Long) From {7}, 345, New Range(Of Date)(#3/1/2024#, #3/5/2024#))

        Dim pay As LabourPay = pays.FindByTradingDayAndJob(#3/4/2024#, 7)
        Assert.Equal(#3/4/2024 6:00:00 AM#, pay.TradingDayRange.Start)
        Assert.Equal(#3/5/2024#, pay.TradingDayRange.End)

        Dim shift As AttendShift = ShiftFromDatabase("2024-03-04 09:00", "2024-03-04 17:30", 8)
        ' This pays 6 of the shift's 8 net hours as Regular, which leaves 2 for later calls.
        pay.AddHours(LabourPayCategory.Regular, shift, 6, 1D, shift.PayStartTime)
        ' A later call may pay only the hours the shift has left.
        Assert.Throws(Of ShiftHoursAllocatedException)(Sub() pay.AddHours(LabourPayCategory.Overtime, shift, 6, 1.5D, shift.PayStartTime.AddHours(6)))
        pay.AddHours(LabourPayCategory.Overtime, shift, 2, 1.5D, shift.PayStartTime.AddHours(6))

        Assert.Equal(6.0, pay(LabourPayCategory.Regular))
        Assert.Equal(2.0, pay(LabourPayCategory.Overtime))
        ' The total is 6 Regular plus 2 Overtime, which equals the shift's 8 net hours.
        Assert.Equal(8.0, pays.TotalHours())
        Assert.Equal(0.0, pay.TotalScheduledHours(LabourPayCategory.Regular))
        ' AllAllocated turns true once the paid hours (6 + 2) reach NetPayHours (8).
        Assert.True(shift.AllAllocated)
        Assert.Equal({shift}, pay.GetDistinctShifts())

        ' Once every net hour is paid, the shift gives no more.
        Assert.Throws(Of ShiftHoursAllocatedException)(Sub() pay.AddHours(LabourPayCategory.Regular, shift, 0.5, 1D, shift.PayEndTime))
        ' No single call may pay more than the shift's net hours.
        Dim longShift As AttendShift = ShiftFromDatabase("2024-03-04 18:00", "2024-03-04 23:00", 4.5)
        Assert.Throws(Of ShiftHoursAllocatedException)(Sub() pay.AddHours(LabourPayCategory.Night, longShift, 5, 1D, longShift.PayStartTime))
    End Sub

End Class
