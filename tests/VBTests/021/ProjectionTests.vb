Imports Brinofen.BusinessObjects
Imports Brinofen.Services
Imports Xunit

''' <summary>
''' Runs the projection services against the shared back-office database fixture, and against an
''' in-memory projection data object set on ProjectionDataService for the interval tests.
''' </summary>
Public Class ProjectionTests
    Implements IClassFixture(Of BackOfficeDatabase)

    ''' <summary>
    ''' Shared by every test of the class, so rows written by one test are still there for the next.
    ''' </summary>
    Private ReadOnly _db As BackOfficeDatabase

    ''' <summary>
    ''' The item tracker and cooker tables with the procedures the projection services run on them.
    ''' </summary>
    Public Sub New(ByVal db As BackOfficeDatabase)
        _db = db
        ' Tables are created only when absent and are never emptied here, so each test works on
        ' item IDs of its own (31, 32 and 41) to keep its rows apart.
        _db.Execute("IF OBJECT_ID(N'tbTestTracker', N'U') IS NULL CREATE TABLE tbTestTracker (ItemID int, Quantity float, Expiry datetime, TransactionTime datetime, Type nvarchar(20))")
        _db.Execute("IF OBJECT_ID(N'tbTestCooker', N'U') IS NULL CREATE TABLE tbTestCooker (CookerID int, InUse bit)")
        ' Ignores @ToInterval and returns every tracked quantity for the item and type.
        _db.Execute("CREATE PROCEDURE qryRENVATECProjectionItemTracker_GetByItemAndType (@ItemID int, @Type nvarchar(20), @ToInterval nvarchar(5)) AS " &
                    "SELECT Quantity FROM tbTestTracker WHERE ItemID = @ItemID AND Type = @Type")
        _db.Execute("CREATE PROCEDURE qryRENVATECProjectionItemTracker_Insert (@ItemID int, @Quantity float, @Expiry datetime, @TransactionTime datetime, @Type nvarchar(20)) AS " &
                    "INSERT INTO tbTestTracker VALUES (@ItemID, @Quantity, @Expiry, @TransactionTime, @Type)")
        ' Echoes the requested quantity as @NumberUpdated and subtracts it from the BackOrder row
        ' only, whatever @IsBackorder says; the rack-out test reads its result from that row.
        _db.Execute("CREATE PROCEDURE qryRENVATECProjectionItemTracker_Update (@ItemID int, @Quantity float, @IsBackorder bit, @NumberUpdated float OUTPUT) AS " &
                    "SET @NumberUpdated = @Quantity " &
                    "UPDATE tbTestTracker SET Quantity = Quantity - @Quantity WHERE ItemID = @ItemID AND Type = 'BackOrder'")
        _db.Execute("IF OBJECT_ID(N'tbTestAudit', N'U') IS NULL CREATE TABLE tbTestAudit (ItemID int, ResolveQuantity int, EventString nvarchar(50))")
        ' Keeps only the item, the resolve quantity and the event text, which are the three values
        ' the on-hand test checks.
        _db.Execute("CREATE PROCEDURE qryRENVATECProjectionAudit_Insert (@ActionID bigint, @ItemID int, @Quantity int, @ResolveQuantity int, @ActionTime datetime, @EventString nvarchar(50)) AS " &
                    "INSERT INTO tbTestAudit VALUES (@ItemID, @ResolveQuantity, @EventString)")
        ' Sets InUse for one cooker, which the rack-out test reads back as 0.
        _db.Execute("CREATE PROCEDURE qryRENVATECProjectionCooker_SetInUse (@CookerID int, @Inuse bit) AS UPDATE tbTestCooker SET InUse = @Inuse WHERE CookerID = @CookerID")
    End Sub

    ''' <summary>A drop manager holding items; nothing else of it is used.</summary>
    Private Class FakeManager
        Implements IDmpcManager

        Public Property CurrentStoreTime As Date Implements IDmpcManager.CurrentStoreTime
        Public Property CurrentProjection As DmpcProjection Implements IDmpcManager.CurrentProjection
        Public Property SalesProcessed As Boolean Implements IDmpcManager.SalesProcessed
        Public Property State As DmpcManagerState Implements IDmpcManager.State
        ''' <summary>
        ''' Items is the only member given a value; the rack-out test adds its items here before
        ''' calling PerformAction, and every other property keeps its default.
        ''' </summary>
        Public ReadOnly Property Items As New DmpcItemCollection Implements IDmpcManager.Items
        Public Property AlarmManager As AlarmManager Implements IDmpcManager.AlarmManager
        Public ReadOnly Property AutoResetChecker As DmpcResetChecker Implements IDmpcManager.AutoResetChecker
        Public ReadOnly Property CookerTimes As ProjectionCookerTimeList Implements IDmpcManager.CookerTimes
        Public Property Actions As DmpcActionCollection Implements IDmpcManager.Actions
        Public ReadOnly Property LogWasteToServer As Boolean Implements IDmpcManager.LogWasteToServer
        Public ReadOnly Property WasteExtension As Integer Implements IDmpcManager.WasteExtension
        Public ReadOnly Property ItemLevels As DmpcItemStatusCollection Implements IDmpcManager.ItemLevels
        Public ReadOnly Property BaseInterval As Short Implements IDmpcManager.BaseInterval
        Public Property ScreenState As DmpcScreenState Implements IDmpcManager.ScreenState
        Public ReadOnly Property NearbyDropWindow As Integer Implements IDmpcManager.NearbyDropWindow
        Public ReadOnly Property CookProportion As Integer Implements IDmpcManager.CookProportion
        Public Event ManagerStarted As EventHandler Implements IDmpcManager.ManagerStarted
        Public Event ActionAdded As ActionEventHandler Implements IDmpcManager.ActionAdded
        Public Event ActionPerformed As ActionEventHandler Implements IDmpcManager.ActionPerformed
        Public Event ActionDismissed As ActionEventHandler Implements IDmpcManager.ActionDismissed
        Public Event ActionDue As ActionEventHandler Implements IDmpcManager.ActionDue
        Public Event ActionsRefreshing As EventHandler Implements IDmpcManager.ActionsRefreshing
        Public Event Tick As EventHandler Implements IDmpcManager.Tick

        ''' <summary>
        ''' The methods below do nothing and return Nothing, 0 or -1, so no call through them
        ''' changes the database or the items.
        ''' </summary>
        Public Sub SaveDrop(drop As DropAction) Implements IDmpcManager.SaveDrop
        End Sub
        Public Function GetUnit(itemId As Integer, action As String) As String Implements IDmpcManager.GetUnit
            Return Nothing
        End Function
        Public Function GetLastDrop(currentTime As Date, itemId As Integer) As DropAction Implements IDmpcManager.GetLastDrop
            Return Nothing
        End Function
        Public Function GetBackorderTotal() As Integer Implements IDmpcManager.GetBackorderTotal
            Return 0
        End Function
        Public Function GetOldestBackorderTime() As Date? Implements IDmpcManager.GetOldestBackorderTime
            Return Nothing
        End Function
        Public Function ListAllAlarmActionSettings() As AlarmActionSettingCollection Implements IDmpcManager.ListAllAlarmActionSettings
            Return Nothing
        End Function
        Public Sub SaveAllAlarmActionSettings(settings As AlarmActionSettingCollection) Implements IDmpcManager.SaveAllAlarmActionSettings
        End Sub
        Public Function GetCookerTime(action As DmpcAction) As ProjectionCookerTime Implements IDmpcManager.GetCookerTime
            Return Nothing
        End Function
        Public Function GetIntervalForCurrentTime() As Date Implements IDmpcManager.GetIntervalForCurrentTime
            Return Nothing
        End Function
        ''' <summary>
        ''' Returns -1 and leaves both ByRef values as the caller passed them.
        ''' </summary>
        Public Function GetCooker(itemID As Integer, requiredTime As Date, currentTime As Date, ByRef capacity As Double, ByRef alternateTimeSlot As Date) As Integer Implements IDmpcManager.GetCooker
            Return -1
        End Function
        Public Sub RefreshCurrentLevels() Implements IDmpcManager.RefreshCurrentLevels
        End Sub
        Public Sub ResetData() Implements IDmpcManager.ResetData
        End Sub
        Public Sub Start() Implements IDmpcManager.Start
        End Sub
        Public Sub [Stop]() Implements IDmpcManager.Stop
        End Sub
        Public Sub LoadActions() Implements IDmpcManager.LoadActions
        End Sub
        Public Sub UpdateProjections() Implements IDmpcManager.UpdateProjections
        End Sub
        Public Sub UpdateActions() Implements IDmpcManager.UpdateActions
        End Sub
        Public Sub ProcessSales(ignoreBackOrders As Boolean) Implements IDmpcManager.ProcessSales
        End Sub
        Public Sub ProcessSales(ignoreBackOrders As Boolean, forceAll As Boolean) Implements IDmpcManager.ProcessSales
        End Sub
    End Class

    ''' <summary>Projection data with fixed totals; records each Adjust call.</summary>
    Private Class FakeProjectionData
        Implements IProjectionData

        ''' <summary>
        ''' Holds one entry per Adjust call: start-end, the factor, then simulated or stored; the
        ''' theory joins the entries with | and compares the whole text.
        ''' </summary>
        Public ReadOnly Adjustments As New List(Of String)
        ''' <summary>
        ''' The interval whose total query returns a table with no rows; when this is left Nothing,
        ''' every non-empty interval gets a row, since VB compares Nothing as an empty string.
        ''' </summary>
        Public MissingInterval As String

        Public Function qryRENVATECProjectionData_Adjust(itemId As Integer, startInterval As String, endInterval As String, adjustment As Double, simulate As Boolean, ByRef adjusted As Double) As Integer Implements IProjectionData.qryRENVATECProjectionData_Adjust
            ' The invariant culture keeps the factor written as 0.75 in the recorded text,
            ' whatever the thread's culture.
            Adjustments.Add(String.Format("{0}-{1} x{2} {3}", startInterval, endInterval, adjustment.ToString(Globalization.CultureInfo.InvariantCulture), If(simulate, "simulated", "stored")))
            ' Reports the same -50 change for every call, simulated or stored, so the tolerance
            ' check always sees the day total drop from 500 to 450.
            adjusted = -50
            Return 1
        End Function

        Public Function qryRENVATECProjectionData_GetProjectionTotalByInterval(itemID As Integer, interval As String, original As Boolean) As DataSet Implements IProjectionData.qryRENVATECProjectionData_GetProjectionTotalByInterval
            Dim ds As New DataSet()
            ds.Tables.Add().Columns.Add("Quantity", GetType(Double))
            ' MaxInterval gets 500 and any other present interval 100, so the day total and the
            ' per-interval projection differ as the tolerance arithmetic needs.
            If interval <> MissingInterval Then ds.Tables(0).Rows.Add(If(interval = ProjectionDataService.MaxInterval, 500.0, 100.0))
            Return ds
        End Function

        Public Function qryRENVATECProjectionData_GetByInterval(itemID As Integer, interval As String) As DataSet Implements IProjectionData.qryRENVATECProjectionData_GetByInterval
            Return Nothing
        End Function

        Public Function qryRENVATECProjectionData_ResetAdjustedQuantity() As Integer Implements IProjectionData.qryRENVATECProjectionData_ResetAdjustedQuantity
            Return 0
        End Function
    End Class

    ''' <summary>
    ''' The change of 50 on 500 passes a tolerance of 1.0 (allowing 500) and of 0.5 (allowing 250),
    ''' so both the simulated and the stored Adjust run; 0.05 allows only 25, so the stored call is
    ''' skipped.
    ''' </summary>
    <Theory>
    <InlineData(1.0, 60, "23:30-00:30 x0.75 simulated|23:30-00:30 x0.75 stored")>
    <InlineData(0.5, 0, "23:30-23:55 x0.75 simulated|23:30-23:55 x0.75 stored")>
    <InlineData(0.05, 0, "23:30-23:55 x0.75 simulated")>
    Public Sub UpdateProjection_StoresTheAdjustmentOnlyWithinTolerance(ByVal tolerance As Double, ByVal window As Integer, ByVal expected As String)
        ' 50 sold against 100 projected with weight 0.5 gives a factor of 0.75; the simulated day
        ' total (500 - 50) must stay within tolerance x 500 of the original 500. The window wraps
        ' at midnight, and 0 runs to the end of the day.
        Dim data As New FakeProjectionData()
        ' Data is shared through ProjectionDataService, so it is set for this test only and put
        ' back to Nothing in Finally, even when an assertion fails.
        ProjectionDataService.Data = data
        Try
            Dim adjuster As New DynamicProjectionAdjuster(4) With {.AdjustmentWeight = 0.5}
            ' Item 7 sells 50 at 23:30, so a window of 60 minutes ends at 00:30, and the range is
            ' kept as start 23:30, end 00:30.
            ProjectionDataService.UpdateProjection(7, 50, New DateTime(2024, 1, 2, 23, 30, 0), adjuster, tolerance, window)
            Assert.Equal(expected, String.Join("|", data.Adjustments))
        Finally
            ProjectionDataService.Data = Nothing
        End Try
    End Sub

    <Fact>
    Public Sub GetProjectedBetweenIntervals_CountsAnIntervalWithoutARowAsNothingProjected()
        ' No row yet for 06:00, and 100 projected to 06:30.
        ProjectionDataService.Data = New FakeProjectionData() With {.MissingInterval = "06:00"}
        Try
            ' The 06:00 query returns an empty table, which must read as 0 rather than throw,
            ' leaving the 100 of 06:30 as the result.
            Assert.Equal(100.0, ProjectionDataService.GetProjectedBetweenIntervals(7, "06:00", "06:30"))
        Finally
            ProjectionDataService.Data = Nothing
        End Try
    End Sub

    <Fact>
    Public Sub PerformAction_RackOutReducesTheBackorderByItsQuantityAndFreesItsCooker()
        Dim manager As New FakeManager()
        ' Both items go into the manager's Items before PerformAction runs, one for each action
        ' below.
        manager.Items.Add(New DmpcItem() With {.ItemId = 31, .HoldTime = 20})
        manager.Items.Add(New DmpcItem() With {.ItemId = 32, .HoldTime = 20})
        ' Backorders of 6 and 5 and cooker 3 in use form the starting state the assertions compare
        ' against.
        _db.Execute("INSERT INTO tbTestTracker (ItemID, Quantity, Type) VALUES (31, 6, 'BackOrder'), (32, 5, 'BackOrder')")
        _db.Execute("INSERT INTO tbTestCooker VALUES (3, 1)")
        Dim resolved As New Date(2024, 1, 2, 10, 52, 0)

        ' A rack out of 4 against a backorder of 6 leaves 2.
        ProjectionActionService.PerformAction(manager, New DmpcAction(7, 31, "RACK OUT", resolved, 12, 4, Double.MinValue, Double.MinValue, False, Integer.MinValue, resolved))
        ' The first action passes Double.MinValue and Integer.MinValue where the second passes 0
        ' and cooker 3; here the full 4 reaches the Update procedure, which takes it from the
        ' BackOrder row: 6 - 4 = 2.
        Assert.Equal(2.0, Convert.ToDouble(_db.Scalar("SELECT Quantity FROM tbTestTracker WHERE ItemID = 31 AND Type = 'BackOrder'")))

        ' A rack out of 3 adjusted to 0 reduces nothing, wastes the 3 and frees the cooker the drop took.
        ProjectionActionService.PerformAction(manager, New DmpcAction(8, 32, "RACK OUT", resolved, 12, 3, 0, Double.MinValue, False, 3, resolved))
        ' The second action's 0 leaves the backorder of 5 as it was.
        Assert.Equal(5.0, Convert.ToDouble(_db.Scalar("SELECT Quantity FROM tbTestTracker WHERE ItemID = 32 AND Type = 'BackOrder'")))
        ' The 3 shows up instead as a Waste row, written through the Insert procedure, which is
        ' the only one here that adds tracker rows.
        Assert.Equal(3.0, Convert.ToDouble(_db.Scalar("SELECT Quantity FROM tbTestTracker WHERE ItemID = 32 AND Type = 'Waste'")))
        ' Cooker 3 was inserted with InUse 1, so 0 shows that SetInUse ran for the cooker named in
        ' the action.
        Assert.Equal(0L, Convert.ToInt64(_db.Scalar("SELECT InUse FROM tbTestCooker WHERE CookerID = 3")))
    End Sub

    <Fact>
    Public Sub InsertOnHandAdjustment_RecordsTheChangeExpiringFromItsTransactionTime()
        ' Setting 12 on hand to 9 at 10:00 with a hold time of 30 records -3 that expires at 10:30,
        ' and the audit logs the same -3.
        ProjectionItemTrackerService.InsertOnHandAdjustment(41, 12, 9, 30, New Date(2024, 1, 2, 10, 0, 0))
        ' The stored change is the new count minus the old, 9 - 12, not the new count itself.
        Assert.Equal(-3.0, Convert.ToDouble(_db.Scalar("SELECT Quantity FROM tbTestTracker WHERE ItemID = 41")))
        ' Expiry is the transaction time passed in plus the hold time of 30 minutes, not the time
        ' the test runs.
        Assert.Equal(New Date(2024, 1, 2, 10, 30, 0), Convert.ToDateTime(_db.Scalar("SELECT Expiry FROM tbTestTracker WHERE ItemID = 41")))
        ' The audit row's event text and resolve quantity are joined into one string, so one check
        ' covers both values written.
        Assert.Equal("SETONHAND -3", Convert.ToString(_db.Scalar("SELECT EventString || ' ' || ResolveQuantity FROM tbTestAudit WHERE ItemID = 41")))
    End Sub

End Class
