Imports Brinofen.BusinessObjects
Imports Brinofen.Services
Imports Xunit

''' <summary>
''' One job per service family through its public call, on the back-office database of the SQL
''' stand-in. The back-office tables and procedures are the host's, so each test puts in its own:
''' a table of the columns the service reads and the procedure its data method runs.
''' </summary>
Public Class ServiceFamilyTests
    Implements IClassFixture(Of BackOfficeDatabase)

    ''' <summary>
    ''' The fixture database shared by all tests of the class; each test uses table and procedure
    ''' names of its own, so the tests don't meet.
    ''' </summary>
    Private ReadOnly _db As BackOfficeDatabase

    Public Sub New(ByVal db As BackOfficeDatabase)
        _db = db
    End Sub

    <Fact>
    Public Sub StoreInfo_IsOfflineOnceTheLastAwakeIsOlderThanTheWait()
        _db.Execute("CREATE TABLE tbTestStoreInfo (StoreID smallint, RegisterID smallint, LastAwake datetime, Status tinyint)")
        ' LastAwake is set 30 minutes back from now and passed as @p0, so the result depends on
        ' the wait compared against 30.
        _db.Execute("INSERT INTO tbTestStoreInfo VALUES (7, 1, @p0, 0)", Date.Now.AddMinutes(-30))
        _db.Execute("CREATE PROCEDURE qryRENVATECStoreInfo_Select AS SELECT StoreID, RegisterID, LastAwake, Status FROM tbTestStoreInfo")

        ' StoreID is a smallint column, matched here with a Short literal.
        Assert.Equal(7S, StoreInfoService.GetStoreInfo().StoreID)
        ' A wait of 15 minutes is shorter than the 30 since LastAwake, so the store counts as
        ' offline; 60 is longer, so it does not.
        Assert.True(StoreInfoService.IsOffline(15, False, 0))
        Assert.False(StoreInfoService.IsOffline(60, False, 0))
    End Sub

    <Fact>
    Public Sub User_GetByUserNameReadsThatUsersRow()
        _db.Execute("CREATE TABLE tbTestUser (UserID bigint, UserName nvarchar(50), EntityID bigint, FirstName nvarchar(50))")
        _db.Execute("INSERT INTO tbTestUser VALUES (1, 'ann', 4, 'Ann'), (2, 'bob', 4, 'Bob')")
        _db.Execute("CREATE PROCEDURE qryRENVATECUser_GetByUserName (@UserName nvarchar(50)) AS SELECT UserID, UserName, EntityID, FirstName FROM tbTestUser WHERE UserName = @UserName")

        ' Both users share entity 4, so the match has to come from the UserName parameter.
        Dim user As BusinessUser = UserService.GetByUserName("bob")
        Assert.Equal(2L, user.UserID)
        Assert.Equal("Bob", user.FirstName)
        ' A name with no row gives Nothing, not an empty user.
        Assert.Null(UserService.GetByUserName("carl"))
    End Sub

    <Fact>
    Public Sub Entity_GetByEntityIDReadsThatEntitysRow()
        _db.Execute("CREATE TABLE tbTestEntity (EntityID bigint, Entity nvarchar(50), EntityTypeID bigint)")
        _db.Execute("INSERT INTO tbTestEntity VALUES (501, 'North', 3), (502, 'South', 3)")
        _db.Execute("CREATE PROCEDURE qryRENVATECEntity_GetByEntityID (@EntityID bigint) AS SELECT EntityID, Entity, EntityTypeID FROM tbTestEntity WHERE EntityID = @EntityID")

        Assert.Equal("South", EntityService.GetEntityByEntityID(502).Entity)
        ' An ID with no row gives Nothing rather than an empty entity.
        Assert.Null(EntityService.GetEntityByEntityID(503))
    End Sub

    <Fact>
    Public Sub Zone_GetZoneByIDReadsThatZonesRow()
        _db.Execute("CREATE TABLE tbTestZone (ZoneId int, Zone nvarchar(50), ZoneType nvarchar(50), ZoneTypeId int)")
        _db.Execute("INSERT INTO tbTestZone VALUES (1, 'East', 'Region', 2), (2, 'West', 'Region', 2)")
        _db.Execute("CREATE PROCEDURE qryRENVATECZone_GetByID (@ZoneID int) AS SELECT ZoneId, Zone, ZoneType, ZoneTypeId FROM tbTestZone WHERE ZoneId = @ZoneID")

        ' Both rows share a zone type, so only the name West shows that the right row was read.
        Dim zone As Zone = ZoneService.GetZoneByID(2)
        Assert.Equal("West", zone.Zone)
        Assert.Equal(2, zone.ZoneTypeId)
    End Sub

    <Fact>
    Public Sub EntityZone_ListsTheZonesOfTheListedEntitiesOrNothing()
        _db.Execute("CREATE TABLE tbTestEntityZone (EntityID bigint, ZoneID int, ZoneType nvarchar(50))")
        _db.Execute("INSERT INTO tbTestEntityZone VALUES (601, 5, 'Ordering'), (602, 6, 'Labour'), (603, 7, 'Ordering')")
        ' The procedure wraps @Value1 in commas and looks for ,ID, inside it, so it matches only
        ' when the service passes the IDs as one comma-separated string, for example ',601,602,'
        ' against '%,601,%'.
        _db.Execute("CREATE PROCEDURE qryRENVATECEntityZone_GetZoneIDsByEntityIDListZoneType (@Value1 nvarchar(4000), @ZoneType nvarchar(50)) AS " &
                    "SELECT EntityID, ZoneID FROM tbTestEntityZone WHERE ZoneType = @ZoneType AND ',' || @Value1 || ',' LIKE '%,' || EntityID || ',%'")

        ' Of entities 601 and 602, only 601 has an Ordering zone, so one entry with zone 5 comes
        ' back.
        Dim zones As EntityZoneList = EntityZoneService.GetEntityZoneIDsByEntityIDListZoneType(New List(Of Long) From {601, 602}, "Ordering")
        Assert.Equal(5, Assert.Single(zones).ZoneID)
        ' Entity 602 has only a Labour zone, and no rows give Nothing rather than an empty list.
        Assert.Null(EntityZoneService.GetEntityZoneIDsByEntityIDListZoneType(New List(Of Long) From {602}, "Ordering"))
    End Sub

    <Fact>
    Public Sub CashDeposit_InsertWritesTheDepositAndHandsBackItsID()
        _db.Execute("CREATE TABLE tbTestDeposit (TransactionCashDepositID int IDENTITY(1,1) PRIMARY KEY, EntityID bigint, FiscalYear nvarchar(10), PeriodNo int, OperatorName nvarchar(50), DepositType nvarchar(50))")
        ' The seed row takes identity 1, so a returned 2 can only come from the SCOPE_IDENTITY
        ' that the procedure selects as keycolumn.
        _db.Execute("INSERT INTO tbTestDeposit (EntityID) VALUES (0)")
        _db.Execute("CREATE PROCEDURE qryRENVATECTransactionCashDeposit_Insert (@EntityID bigint, @EntityTypeID bigint, @OwnerEntityID bigint, @FiscalYear nvarchar(10), " &
                    "@StartDate datetime, @EndDate datetime, @PeriodNo int, @CashDepositDate datetime, @OperatorID bigint, @OperatorName nvarchar(50), @DepositType nvarchar(50)) AS " &
                    "INSERT INTO tbTestDeposit (EntityID, FiscalYear, PeriodNo, OperatorName, DepositType) VALUES (@EntityID, @FiscalYear, @PeriodNo, @OperatorName, @DepositType) " &
                    "SELECT SCOPE_IDENTITY() AS keycolumn")

        Dim id As Long = TransactionCashDepositService.Insert(41, 4, 1, "2024", #1/1/2024#, #12/31/2024#, 3, #1/2/2024#, 7, "Clerk", "Shift")
        ' The ID comes back as a Long, although the identity column is an int.
        Assert.Equal(2L, id)
        ' Five of the eleven arguments reach stored columns; reading them back in one string
        ' checks that each landed in its own column.
        Assert.Equal("41|2024|3|Clerk|Shift", Convert.ToString(_db.Scalar("SELECT EntityID || '|' || FiscalYear || '|' || PeriodNo || '|' || OperatorName || '|' || DepositType FROM tbTestDeposit WHERE TransactionCashDepositID = 2")))
    End Sub

    <Fact>
    Public Sub CashDeposit_GetDepositByIdReadsThatDepositOrNothing()
        _db.Execute("CREATE TABLE tbTestDepositRead (TransactionCashDepositID bigint, EntityID bigint, ClerkName nvarchar(50))")
        _db.Execute("INSERT INTO tbTestDepositRead VALUES (9, 41, 'Ann')")
        _db.Execute("CREATE PROCEDURE qryRENVATECTransactionCashDeposit_GetByTransactionCashDepositID (@Id bigint) AS " &
                    "SELECT TransactionCashDepositID, EntityID, ClerkName FROM tbTestDepositRead WHERE TransactionCashDepositID = @Id")

        ' Deposit 9 exists and 10 does not, so the reader must map a row to a deposit and no row
        ' to Nothing.
        Assert.Equal("Ann", TransactionCashDepositService.GetDepositById(9).ClerkName)
        Assert.Null(TransactionCashDepositService.GetDepositById(10))
    End Sub

    <Fact>
    Public Sub CashDeposit_StoreCloseGetsItsOwnDepositBesideACashierDeposit()
        _db.Execute("CREATE TABLE tbTestStoreClose (TransactionCashDepositID int IDENTITY(1,1) PRIMARY KEY, EntityID bigint, Type nvarchar(50))")
        ' The day already has a Cashier Close deposit, with identity 1.
        _db.Execute("INSERT INTO tbTestStoreClose (EntityID, Type) VALUES (42, 'Cashier Close')")
        ' Sets a fixed period, 06:00 to 06:00 the next day, whatever entity and day are passed.
        _db.Execute("CREATE PROCEDURE qryMMSMXDay_ListByCalendarDay (@EntityID bigint, @CalendarDay datetime, @PeriodOpen datetime OUTPUT, @PeriodClose datetime OUTPUT) AS " &
                    "SELECT @PeriodOpen = '2024-01-02 06:00:00', @PeriodClose = '2024-01-03 06:00:00'")
        ' Both lookup procedures return the cashier row for entity 42, so the service sees a
        ' deposit for the day that is not a store close.
        _db.Execute("CREATE PROCEDURE qryRENVATECTransactionCashDeposit_GetByEntityCashDepositDate (@EntityId bigint, @CashDepositDate datetime) AS " &
                    "SELECT TransactionCashDepositID, Type FROM tbTestStoreClose WHERE EntityID = @EntityId")
        _db.Execute("CREATE PROCEDURE qryRENVATECTransactionCashDeposit_ListaLLByEntityIDDate (@EntityID bigint, @Thedate datetime) AS " &
                    "SELECT TransactionCashDepositID, Type FROM tbTestStoreClose WHERE EntityID = @EntityID")
        ' Inserts only the entity and the type, and hands back the new identity as keycolumn.
        _db.Execute("CREATE PROCEDURE qryRENVATECTransactionCashDeposit_InsertWithShift (@EntityID bigint, @DepositType nvarchar(50)) AS " &
                    "INSERT INTO tbTestStoreClose (EntityID, Type) VALUES (@EntityID, @DepositType) SELECT SCOPE_IDENTITY() AS keycolumn")

        ' The cashier deposit of the day stays as it is, and the store close gets a row of its own.
        Dim storeCloseId As Long
        ' Returns True and sets storeCloseId through its ByRef argument.
        Assert.True(TransactionCashDepositService.CreateStoreCloseDeposit(42, 4, 1, #1/1/2024#, #12/31/2024#, 1, "2024", #1/2/2024#, storeCloseId))
        Assert.Equal(2L, storeCloseId)
        ' Row 2 is typed Store Close, the DepositType the service passed for the new row.
        Assert.Equal("Store Close", Convert.ToString(_db.Scalar("SELECT Type FROM tbTestStoreClose WHERE TransactionCashDepositID = 2")))
    End Sub

    <Fact>
    Public Sub CashCount_AnUpdateThatFailsOnADetailLeavesTheWholeCountAsItWas()
        _db.Execute("CREATE TABLE tbTestCount (TransactionCashCountID bigint, Total int)")
        _db.Execute("INSERT INTO tbTestCount VALUES (31, 100)")
        ' The CHECK on Loose makes any negative count fail inside the database, which is the
        ' failure this test needs.
        _db.Execute("CREATE TABLE tbTestCountDetail (TransactionCashCountID bigint, DenominationCode nvarchar(10), Loose int CHECK (Loose >= 0))")
        _db.Execute("INSERT INTO tbTestCountDetail VALUES (31, 'N10', 5), (31, 'N20', 2)")
        _db.Execute("CREATE PROCEDURE qryRENVATECTransactionCashCount_Update (@Total float, @TransactionCashCountID bigint) AS " &
                    "UPDATE tbTestCount SET Total = @Total WHERE TransactionCashCountID = @TransactionCashCountID")
        _db.Execute("CREATE PROCEDURE qryRENVATECTransactionCashCountDetail_Update (@TransactionCashCountID bigint, @DenominationCode nvarchar(10), @Loose int) AS " &
                    "UPDATE tbTestCountDetail SET Loose = @Loose WHERE TransactionCashCountID = @TransactionCashCountID AND DenominationCode = @DenominationCode")

        ' N10 goes from 5 to 6 and the total from 100 to 140, both valid; only N20's -1 breaks the
        ' check.
        Dim count As New CashCount With {.TransactionCashCountID = 31, .Total = 140, .TimeStamp = #3/4/2024#, .Details = New CashCountDetailList From {
            New CashCountDetail With {.DenominationCode = "N10", .Loose = 6}, New CashCountDetail With {.DenominationCode = "N20", .Loose = -1}}}
        ' SqlException reaches the caller, so Save passes the database error on rather than
        ' returning a result.
        Assert.Throws(Of SqlClient.SqlException)(Sub() TransactionCashCountService.Save(count))
        ' A total of 100 and N10 at 5 mean the writes that could pass were undone along with the
        ' failing one; the join picks the N10 row beside the single count row.
        Assert.Equal("100|5", Convert.ToString(_db.Scalar("SELECT c.Total || '|' || d.Loose FROM tbTestCount c JOIN tbTestCountDetail d ON d.DenominationCode = 'N10'")))
    End Sub

    <Fact>
    Public Sub Entity_ListStoresAvailableToUserIsEmptyForAUserOfNoStoreType()
        Dim user As New BusinessUser With {.EntityTypeID = EntityType.None, .Permission = New Permission()}
        ' This test sets up no rows; the user of type None with an empty Permission gets an empty
        ' list, and Assert.Empty also shows that the result is not Nothing.
        Assert.Empty(EntityService.ListStoresAvailableToUser(user))
    End Sub

    <Fact>
    Public Sub Localisation_AKeyWithNoTranslationGetsTheCallersDefault()
        _db.Execute("CREATE TABLE tbTestTranslation (ResourceKey nvarchar(50), Localised nvarchar(50))")
        _db.Execute("INSERT INTO tbTestTranslation VALUES ('Yes', 'Oui')")
        ' When no row matches, the SELECT assigns nothing and @Translation keeps its NULL.
        _db.Execute("CREATE PROCEDURE qryRENVATECLocalisation_GetTranslationSpecial (@ResourceKey nvarchar(50), @Translation nvarchar(4000) OUTPUT) AS " &
                    "SELECT @Translation = Localised FROM tbTestTranslation WHERE ResourceKey = @ResourceKey")

        Assert.Equal("Oui", LocalisationService.DataDrivenTranslationForceCulture("Button", "Yes", "Yes", "fr-FR"))
        ' No has no row, so the call returns the text passed in instead of an empty string or
        ' Nothing.
        Assert.Equal("No", LocalisationService.DataDrivenTranslationForceCulture("Button", "No", "No", "fr-FR"))
    End Sub

    <Fact>
    Public Sub OfflineSettings_AUserInsertOfNoRowLeavesTheUserTableAsItWas()
        _db.Execute("CREATE TABLE tbTestOfflineUser (UserID bigint, UserName nvarchar(50))")
        _db.Execute("INSERT INTO tbTestOfflineUser VALUES (9, 'old')")
        ' DeleteAll clears the table before the inserts run, so the old row survives only if the
        ' whole replace is undone.
        _db.Execute("CREATE PROCEDURE qryRENVATECUser_DeleteAll AS DELETE FROM tbTestOfflineUser")
        ' The NOT EXISTS makes a repeated UserID insert zero rows instead of raising an error.
        _db.Execute("CREATE PROCEDURE qryRENVATECUser_Insert (@UserID bigint, @UserName nvarchar(50)) AS " &
                    "INSERT INTO tbTestOfflineUser SELECT @UserID, @UserName WHERE NOT EXISTS (SELECT 1 FROM tbTestOfflineUser WHERE UserID = @UserID)")

        ' The second user repeats the first one's ID, so its insert adds no row.
        Dim users As New FullUserList
        ' Each entry is an ID and a name split on the space, so ann and bob both get ID 1.
        For Each name As String In {"1 ann", "1 bob", "2 cy"}
            users.Add(New FullUser With {.UserID = CLng(name.Split(" "c)(0)), .UserName = name.Split(" "c)(1), .DateOfBirth = #1/1/1990#, .Since = #1/1/2020#})
        Next
        ' The zero-row insert for bob makes the replace report False rather than throw.
        Assert.False(OfflineSettingsService.ReplaceAllUserInfo(users, New GroupList(), New GroupUserList(), New EntityUserList()))
        ' GROUP_CONCAT over all rows gives only 9 old, so the delete and ann's insert were both
        ' undone and no new user remains.
        Assert.Equal("9 old", Convert.ToString(_db.Scalar("SELECT GROUP_CONCAT(UserID || ' ' || UserName) FROM tbTestOfflineUser")))
    End Sub

End Class
