Imports Brinofen.Services
Imports Xunit

''' <summary>
''' Day/shift markers on plain procedures of the names the data layer calls, over tables of the test's own.
''' </summary>
Public Class DayShiftMarkerDataTests
    Implements IClassFixture(Of BackOfficeDatabase)

    ''' <summary>
    ''' Shared fixture that owns the server and the connection string for every test in this class.
    ''' </summary>
    Private ReadOnly _db As BackOfficeDatabase

    ''' <summary>
    ''' xUnit runs this constructor before each test with the one BackOfficeDatabase shared by the
    ''' class, so the setup repeats against the same database.
    ''' </summary>
    Public Sub New(ByVal db As BackOfficeDatabase)
        _db = db
        ' Tables are created only when missing because this setup repeats for every test; the
        ' procedures keep the names and parameter lists the data layer calls, but read and write
        ' only these four tables. The rule procedure returns one fixed row for any entity, with a
        ' 06:00 start, 2 days in advance and 3 shifts per day. ListByCalendarDay returns the
        ' period through output parameters as the earliest DayOpen and latest DayClose for that
        ' calendar day, then the day rows. The marker lookup returns the latest marker before the
        ' time, any marker exactly at it, and the earliest marker after it.
        For Each sql As String In {
            "IF OBJECT_ID(N'tbTestDay', N'U') IS NULL CREATE TABLE tbTestDay (MXDayID int IDENTITY(1,1), EntityID bigint, DayOpen datetime, DayClose datetime, CalendarDay datetime, Title nvarchar(50))",
            "IF OBJECT_ID(N'tbTestMarker', N'U') IS NULL CREATE TABLE tbTestMarker (MXDayShiftMarkerID int IDENTITY(1,1), MarkerType tinyint, EntityID bigint, Description nvarchar(50), MarkerDateTime datetime, Source nvarchar(50))",
            "IF OBJECT_ID(N'tbTestDayShift', N'U') IS NULL CREATE TABLE tbTestDayShift (MXDayShiftID int IDENTITY(1,1), MXDayID bigint, ShiftNumber bigint, ShiftOpen datetime, ShiftClose datetime, Title nvarchar(50))",
            "IF OBJECT_ID(N'tbTestShift', N'U') IS NULL CREATE TABLE tbTestShift (MXShiftID int IDENTITY(1,1), EntityID bigint, ShiftType tinyint, ShiftOpen datetime, ShiftClose datetime, ClerkName nvarchar(50))",
            "CREATE PROCEDURE qryMMSMXDayRules_GetByEntityID (@EntityID bigint) AS SELECT @EntityID AS EntityID, 1 AS Type, 1 AS Continuous, 1 AS CalendarDayRule, CONVERT(datetime, '1900-01-01 06:00:00') AS StartTime, 2 AS DaysInAdvance, 3 AS MaxShiftsPerDay",
            "CREATE PROCEDURE qryMMSMXDay_ListByCalendarDay (@EntityID bigint, @CalendarDay datetime, @PeriodOpen datetime OUTPUT, @PeriodClose datetime OUTPUT) AS " &
            "SELECT @PeriodOpen = MIN(DayOpen), @PeriodClose = MAX(DayClose) FROM tbTestDay WHERE EntityID = @EntityID AND CalendarDay = @CalendarDay " &
            "SELECT * FROM tbTestDay WHERE EntityID = @EntityID AND CalendarDay = @CalendarDay",
            "CREATE PROCEDURE qryMMSMXDay_ListByEntityDates (@EntityID bigint, @StartDate datetime, @EndDate datetime) AS SELECT * FROM tbTestDay WHERE EntityID = @EntityID AND DayClose > @StartDate AND DayOpen < @EndDate",
            "CREATE PROCEDURE qryMMSMXDay_DeleteDaysByRange (@EntityId bigint, @StartTime datetime, @EndTime datetime) AS DELETE FROM tbTestDay WHERE EntityID = @EntityId AND DayOpen >= @StartTime AND DayClose <= @EndTime",
            "CREATE PROCEDURE qryMMSMXDay_Insert (@EntityId bigint, @StartTime datetime, @EndTime datetime, @Value4 datetime, @DayTitle nvarchar(50), @NewID bigint OUTPUT) AS " &
            "INSERT INTO tbTestDay (EntityID, DayOpen, DayClose, CalendarDay, Title) VALUES (@EntityId, @StartTime, @EndTime, @Value4, @DayTitle) SET @NewID = SCOPE_IDENTITY()",
            "CREATE PROCEDURE qryMMSMXDayShift_ListByEntityDates (@EntityID bigint, @StartTime datetime, @EndTime datetime) AS SELECT s.* FROM tbTestDayShift s JOIN tbTestDay d ON d.MXDayID = s.MXDayID WHERE d.EntityID = @EntityID AND s.ShiftOpen >= @StartTime AND s.ShiftClose <= @EndTime",
            "CREATE PROCEDURE qryMMSMXDayShift_DeleteByDayID (@MXDayID bigint) AS DELETE FROM tbTestDayShift WHERE MXDayID = @MXDayID",
            "CREATE PROCEDURE qryMMSMXDayShift_Insert (@MXDayID bigint, @ShiftType tinyint, @ShiftNumber bigint, @ShiftOpen datetime, @ShiftClose datetime, @Title nvarchar(50), @Description nvarchar(50), @ExportComplete tinyint, @AccountsExportComplete tinyint, @Source nvarchar(50), @AuthorisedBy nvarchar(50), @RegisterID int, @ClerkID int, @ClerkName nvarchar(50), @MXDayShiftID bigint OUTPUT) AS " &
            "INSERT INTO tbTestDayShift (MXDayID, ShiftNumber, ShiftOpen, ShiftClose, Title) VALUES (@MXDayID, @ShiftNumber, @ShiftOpen, @ShiftClose, @Title) SET @MXDayShiftID = SCOPE_IDENTITY()",
            "CREATE PROCEDURE qryMMSMXDayShiftMarker_ListByEntityDates (@EntityID bigint, @StartTime datetime, @EndTime datetime) AS SELECT * FROM tbTestMarker WHERE EntityID = @EntityID AND MarkerDateTime >= @StartTime AND MarkerDateTime <= @EndTime",
            "CREATE PROCEDURE qryMMSMXDayShiftMarker_ListMarkerTypeByEntityDates (@EntityID bigint, @StartDate datetime, @EndDate datetime, @MarkerType tinyint) AS SELECT * FROM tbTestMarker WHERE EntityID = @EntityID AND MarkerType = @MarkerType AND MarkerDateTime >= @StartDate AND MarkerDateTime <= @EndDate",
            "CREATE PROCEDURE qryMMSMXDayShiftMarker_SelectDayMarkersByEntityTime (@EntityId bigint, @MarkerDate datetime, @MarkerType tinyint) AS " &
            "SELECT (SELECT MAX(MarkerDateTime) FROM tbTestMarker WHERE EntityID = @EntityId AND MarkerType = @MarkerType AND MarkerDateTime < @MarkerDate) AS LowerMarker, " &
            "(SELECT MAX(MarkerDateTime) FROM tbTestMarker WHERE EntityID = @EntityId AND MarkerType = @MarkerType AND MarkerDateTime = @MarkerDate) AS MidMarker, " &
            "(SELECT MIN(MarkerDateTime) FROM tbTestMarker WHERE EntityID = @EntityId AND MarkerType = @MarkerType AND MarkerDateTime > @MarkerDate) AS UpperMarker",
            "CREATE PROCEDURE qryMMSMXDayShiftMarker_DeleteDaysAndShiftsByDateRange (@EntityId bigint, @StartDate datetime, @EndDate datetime) AS DELETE FROM tbTestMarker WHERE EntityID = @EntityId AND MarkerDateTime >= @StartDate AND MarkerDateTime < @EndDate",
            "CREATE PROCEDURE qryMMSMXDayShiftMarker_Insert (@MarkerType tinyint, @EntityID bigint, @Description nvarchar(50), @MarkerDateTime datetime, @PosCalendarDay datetime, @Source nvarchar(50), @RegisterID int, @ExclusionRange int, @MXDayShiftMarkerID bigint OUTPUT) AS " &
            "INSERT INTO tbTestMarker (MarkerType, EntityID, Description, MarkerDateTime, Source) VALUES (@MarkerType, @EntityID, @Description, @MarkerDateTime, @Source) SET @MXDayShiftMarkerID = SCOPE_IDENTITY()",
            "CREATE PROCEDURE qryMMSMXDayShiftMarker_GetLastDayMarkerDate (@EntityID bigint, @MarkerDate datetime OUTPUT) AS SELECT @MarkerDate = MAX(MarkerDateTime) FROM tbTestMarker WHERE EntityID = @EntityID AND MarkerType = 3",
            "CREATE PROCEDURE qryMMSMXShift_ListByEntityDates (@EntityID bigint, @StartTime datetime, @EndTime datetime) AS SELECT * FROM tbTestShift WHERE EntityID = @EntityID AND ShiftOpen >= @StartTime AND ShiftOpen < @EndTime",
            "CREATE PROCEDURE qryMMSMXShift_DeleteByDateRange (@EntityId bigint, @StartDate datetime, @EndDate datetime) AS DELETE FROM tbTestShift WHERE EntityID = @EntityId AND ShiftOpen >= @StartDate AND ShiftOpen < @EndDate",
            "CREATE PROCEDURE qryMMSMXShift_Insert (@EntityId bigint, @ShiftType tinyint, @ShiftNumber bigint, @ShiftOpen datetime, @ShiftClose datetime, @Title nvarchar(50), @Description nvarchar(50), @ExportComplete tinyint, @AccountsExportComplete tinyint, @Source nvarchar(50), @AuthorisedBy nvarchar(50), @RegisterId int, @ClerkId int, @ClerkName nvarchar(50), @MXShiftID bigint OUTPUT) AS " &
            "INSERT INTO tbTestShift (EntityID, ShiftType, ShiftOpen, ShiftClose, ClerkName) VALUES (@EntityId, @ShiftType, @ShiftOpen, @ShiftClose, @ClerkName) SET @MXShiftID = SCOPE_IDENTITY()"}
            ' Statements run one at a time, each on its own connection, in list order.
            _db.Execute(sql)
        Next
    End Sub

    ''' <summary>
    ''' Builds a request from the XML and runs it through the service, which reaches the tables
    ''' above only through those procedures.
    ''' </summary>
    Private Shared Function Request(ByVal xml As String) As MarkerResponseDocument
        Dim document As New MarkerRequestDocument()
        document.LoadXml(xml)
        Return DayShiftMarkerService.ProcessDayShiftMarkerRequest(document)
    End Function

    ''' <summary>
    ''' Joins the values of every node the XPath matches with commas, in document order, so a test
    ''' can compare several attributes as one string.
    ''' </summary>
    Private Shared Function Values(ByVal response As MarkerResponseDocument, ByVal path As String) As String
        Return String.Join(",", response.SelectNodes(path).Cast(Of Xml.XmlNode)().Select(Function(n) n.Value))
    End Function

    <Fact>
    Public Sub GetData_ReturnsThePeriodBoundsAndTheDay()
        ' Each test uses its own EntityID (1001, 1002, 1003) because rows stay in the shared
        ' tables across tests; this day runs from 06:00 to 06:00 the next morning.
        _db.Execute("INSERT INTO tbTestDay (EntityID, DayOpen, DayClose, CalendarDay, Title) VALUES (1001, '2026-12-14 06:00:00', '2026-12-15 06:00:00', '2026-12-14', 'Monday')")
        ' GetData needs both EntityId and BusinessDate in the selection element.
        Dim response As MarkerResponseDocument = Request("<request operation='GetData'><selection EntityId='1001' BusinessDate='2026-12-14'/></request>")
        Assert.True(response.Success, response.Message)
        ' StartDate and EndDate come from the period output parameters, the MIN of DayOpen and the
        ' MAX of DayClose over the single day row, written with slashes and a 24-hour time.
        Assert.Equal("2026/12/14 06:00:00", Values(response, "/response/selection/@StartDate"))
        Assert.Equal("2026/12/15 06:00:00", Values(response, "/response/selection/@EndDate"))
        ' The day titles come from the procedure's second result set.
        Assert.Equal("Monday", Values(response, "/response/days/day/@Title"))
    End Sub

    <Fact>
    Public Sub UpdateData_ReplacesThePeriodsMarkersAndShifts()
        ' Seeds a day, an old 07:00 marker and a shift for Bob, which the update is expected to
        ' replace.
        _db.Execute("INSERT INTO tbTestDay (EntityID, DayOpen, DayClose, CalendarDay, Title) VALUES (1002, '2026-12-14 06:00:00', '2026-12-15 06:00:00', '2026-12-14', 'Monday')")
        ' MarkerType 3 is the type that GetLastDayMarkerDate reads.
        _db.Execute("INSERT INTO tbTestMarker (MarkerType, EntityID, Description, MarkerDateTime) VALUES (3, 1002, 'old', '2026-12-14 07:00:00')")
        _db.Execute("INSERT INTO tbTestShift (EntityID, ShiftType, ShiftOpen, ShiftClose, ClerkName) VALUES (1002, 1, '2026-12-14 08:00:00', '2026-12-14 12:00:00', 'Bob')")
        ' The two new markers at 06:00 on the business day and on the next day bound it, and the
        ' single new shift runs from 09:00 to 17:00.
        Dim response As MarkerResponseDocument = Request("<request operation='UpdateData'><selection EntityId='1002' BusinessDate='2026-12-14'/><markers>" &
            "<m MarkerType='3' EntityID='1002' Description='open' MarkerDateTime='2026-12-14 06:00:00'/><m MarkerType='3' EntityID='1002' Description='next' MarkerDateTime='2026-12-15 06:00:00'/></markers>" &
            "<shifts><s EntityID='1002' ShiftType='1' ShiftOpen='2026-12-14 09:00:00' ShiftClose='2026-12-14 17:00:00' ClerkName='Ann'/></shifts></request>")
        ' The message is passed so a failure shows the service's own error text.
        Assert.True(response.Success, response.Message)
        ' Only the two new markers come back, in the order sent, so the old marker is no longer in
        ' the period.
        Assert.Equal("open,next", Values(response, "/response/markers/dayShiftMarker/@Description"))
        ' Ann's shift is the only one returned, so Bob's shift is no longer in the range.
        Assert.Equal("Ann", Values(response, "/response/shifts/shift/@ClerkName"))
        ' The day still opens at 06:00, matching the first new marker.
        Assert.Equal("2026/12/14 06:00:00", Values(response, "/response/days/day/@DayOpen"))
    End Sub

    <Fact>
    Public Sub PregenerateDays_MarksTodayAndTheDaysInAdvance()
        ' With the fixed rule row giving a 06:00 start and 2 days in advance, one call is expected
        ' to leave exactly two type-3 markers for the entity, dated from the current day.
        DayShiftMarkerService.PregenerateDays(1003)
        ' COUNT(*) comes back as an Object, so it is converted to Long before the comparison.
        Assert.Equal(2L, Convert.ToInt64(_db.Scalar("SELECT COUNT(*) FROM tbTestMarker WHERE EntityID = 1003 AND MarkerType = 3")))
    End Sub

End Class
