Imports Brinofen.BusinessObjects.BaseSystem.Polling.iPOS
Imports Brinofen.POS.Common
Imports Brinofen.POS.iPOS
Imports LiveLink.VBTests.PosImports
Imports Xunit

Namespace iPOSImport

    ''' <summary>
    ''' The iPOS import as 056 ProcessiPOS runs it: New iPOS(entity, connection string), then
    ''' Process(day). The iPOS tables sit on the SQL Server stand-in beside tbSalesMain
    ''' (iPOSSQLDataAccessEnabled).
    ''' </summary>
    Public Class iPOSImportTests
        Implements IDisposable

        ''' <summary>
        ''' xUnit builds a new instance for each test, so each test gets its own SalesDatabase
        ''' holding the iPOS tables made in the constructor. Dispose turns the shared iPOS switches
        ''' back off and disposes the database. Tests insert orders, transactions or reconciliation
        ''' rows for 14 December 2026, run iPOS.Process (often twice, to show nothing is written
        ''' again) and read tbSalesMain back as pipe-joined rows. The product-update tests either
        ''' call iPOSUpdateHelper against a local eRetailer server, or set iPOSProduct's list by
        ''' reflection and call ApplyUpdate.
        ''' </summary>
        Private ReadOnly _day As New Date(2026, 12, 14)
        Private ReadOnly _database As New SalesDatabase()

        Public Sub New()
            LiveLinkConfiguration.iPOSSQLDataAccessEnabled = True
            ' SQL data access is switched on first. CreateTables takes an Action so the same
            ' statements can run through any executor, here the test database's.
            CreateTables(AddressOf _database.Execute)
        End Sub

        ''' <summary>The iPOS tables the import reads, with two staff, two departments and three products.</summary>
        Public Shared Sub CreateTables(execute As Action(Of String))
            execute("CREATE TABLE Orders (OrderKey INT, WorkStation INT, Status INT, TotalSales MONEY, TotalTax MONEY, TotalTend MONEY, TotalCash MONEY, DriverKey INT, PaidKey INT, UnpayKey INT, UpdateKey INT, CancelKey INT, CustomerKey INT, StaffKey INT, EcommerceOrderNo INT, EcommercePaymentID VARCHAR(50), EcommerceBankAuthID VARCHAR(50), OrderDteTme DATETIME, BumpDteTme DATETIME, DriverDteTme DATETIME, PaidDteTme DATETIME, UnpayDteTme DATETIME, CancelDteTme DATETIME, CreateDteTme DATETIME, UpdateDteTme DATETIME, TimedDteTme DATETIME, OrderTypeKey INT, CompanyCar BIT, StartTme INT, MakeTme INT, Monitor INT)")
            execute("CREATE TABLE OrderTypes (OrderTypeKey INT, OrderTypeName VARCHAR(50))")
            execute("CREATE TABLE Staff (StaffKey INT, StaffName VARCHAR(50))")
            execute("CREATE TABLE Transactions (TransactionKey INT, OrderKey INT, Sequence INT, TranType VARCHAR(5), TranModifier VARCHAR(5), TranQty MONEY, TranTotalPrice MONEY, TranOrigPrice MONEY, ParentKey INT, PromoKey INT, ProductKey INT, StaffKey INT)")
            execute("CREATE TABLE Products (ProductKey INT, ProductName VARCHAR(50), DepartmentKey INT)")
            execute("CREATE TABLE Departments (DepartmentKey INT, DepartmentName VARCHAR(50))")
            execute("CREATE TABLE CashRec (CashRecKey INT, CashRecDte DATETIME, CashRecSales MONEY)")
            execute("CREATE TABLE DriverRec (DriverRecKey INT, DriverRecDte DATETIME, DriverRecTotal MONEY, DriverRecComment VARCHAR(50), DriverKey INT)")
            execute("CREATE TABLE FloatRec (FloatRecKey INT, FloatRecDte DATETIME, FloatRecTotal MONEY, TillNumber INT)")
            execute("CREATE TABLE SafeDrops (SafeDropKey INT, SafeDropDte DATETIME, SafeDropTotal MONEY, TillNumber INT)")
            ' Order types 2 and 3 and staff 5 and 7 are the keys that AddOrder and the
            ' transactions use.
            execute("INSERT INTO OrderTypes VALUES (2, 'Delivery')")
            execute("INSERT INTO OrderTypes VALUES (3, 'Pickup')")
            execute("INSERT INTO Staff VALUES (5, 'Ann')")
            execute("INSERT INTO Staff VALUES (7, 'Dan')")
            execute("INSERT INTO Departments VALUES (1, 'Pizza')")
            execute("INSERT INTO Departments VALUES (14, 'Payments')")
            execute("INSERT INTO Products VALUES (10, 'Margherita', 1)")
            execute("INSERT INTO Products VALUES (11, 'Garlic Bread', 1)")
            ' Product 90, EFTPOS, sits in department 14 and is what the tender transactions use.
            execute("INSERT INTO Products VALUES (90, 'EFTPOS', 14)")
        End Sub

        Private Sub AddOrder(orderKey As Integer, orderType As Integer, staffKey As Integer, driverKey As Integer, total As Decimal, ordered As String, paid As String)
            ' InvariantCulture keeps the decimal point in the SQL; under de-DE, 18.5 would
            ' otherwise format as 18,5. TotalTax is always 1.5, and Monitor is 2 unless a test
            ' changes it.
            _database.Execute(String.Format(Globalization.CultureInfo.InvariantCulture,
                "INSERT INTO Orders (OrderKey, WorkStation, Status, TotalSales, TotalTax, TotalTend, TotalCash, DriverKey, CustomerKey, StaffKey, OrderDteTme, PaidDteTme, OrderTypeKey, CompanyCar, StartTme, MakeTme, Monitor) " &
                "VALUES ({0}, 1, 1, {1}, 1.5, {1}, 0, {2}, 300, {3}, '{4}', '{5}', {6}, 0, 0, 0, 2)", orderKey, total, driverKey, staffKey, ordered, paid, orderType))
        End Sub

        Private Function Rows(sql As String) As String()
            Return _database.Rows(sql).Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", SalesDatabase.Fields(r))).ToArray()
        End Function

        <Fact>
        Public Sub DayOfOrdersIsWrittenOnceAsHeaderItemsPaymentAndTimes()
            ' Order 1001 is a pickup (type 3) with two sales and a T transaction of -18.5 on
            ' product 90; order 1002 is a delivery (type 2) by driver 7.
            AddOrder(1001, 3, 5, 0, 18.5D, "2026-12-14 12:00:00.000", "2026-12-14 12:10:00.000")
            _database.Execute("INSERT INTO Transactions VALUES (1, 1001, 1, 'S', '', 1, 15, 15, 0, 0, 10, 5)")
            _database.Execute("INSERT INTO Transactions VALUES (2, 1001, 2, 'S', '', 1, 3.5, 3.5, 0, 0, 11, 5)")
            _database.Execute("INSERT INTO Transactions VALUES (3, 1001, 3, 'T', '', 1, -18.5, -18.5, 0, 0, 90, 5)")
            AddOrder(1002, 2, 2, 7, 25D, "2026-12-14 18:30:00.000", "2026-12-14 18:31:00.000")
            _database.Execute("INSERT INTO Transactions VALUES (4, 1002, 1, 'S', '', 1, 25, 25, 0, 0, 10, 2)")
            Dim import As New iPOS(42, _database.ConnectionString)

            ' The second run on the same day must leave the rows of the first untouched.
            Assert.True(import.Process(_day))
            Assert.True(import.Process(_day))

            ' The tender of -18.5 comes out as a positive Payment of 18.5. Header 1002 carries 7
            ' in Flag, its DriverKey, and 1 in PriceLevel.
            Assert.Equal({"1001|H||18.5|1|1.5|1|0", "1001|I|Item|15|1|0||", "1001|I|Item|3.5|1|0||", "1001|F|Payment|18.5|1|0||", "1001|F|OrderType|18.5|1|0||", "1001|F|Tax|1.5|1|0||",
                          "1002|H||25|1|1.5|7|1", "1002|I|Item|25|1|0||", "1002|F|OrderType|25|1|0||", "1002|F|Tax|1.5|1|0||", "1002|F|Payment|25|1|0||"},
                         Rows("SELECT TransactionID, RecordType, RecordSubType, PollAmount, PollCount, ItemTax, Flag, PriceLevel FROM tbSalesMain WHERE RecordType <> 'S' AND EntityID = 42 ORDER BY SalesMainID"))
            ' Times are stored in PLUCode as dd-MMM-yyyy HH:mm:ss text; MakeMonitor has the order
            ' time.
            Assert.Equal({"1001|OrderTime|14-Dec-2026 12:00:00", "1001|PaidTime|14-Dec-2026 12:10:00", "1001|MakeMonitor|14-Dec-2026 12:00:00"},
                         Rows("SELECT TransactionID, RecordSubType, PLUCode FROM tbSalesMain WHERE RecordType = 'S' AND TransactionID = 1001 ORDER BY SalesMainID"))
        End Sub

        <Fact>
        Public Sub OrderChangedSinceItWasStoredIsReversedAndWrittenAgainWithItsReduction()
            AddOrder(1001, 3, 5, 0, 18.5D, "2026-12-14 12:00:00.000", "2026-12-14 12:10:00.000")
            _database.Execute("INSERT INTO Transactions VALUES (1, 1001, 1, 'S', '', 1, 18.5, 18.5, 0, 0, 10, 5)")
            Assert.True(New iPOS(42, _database.ConnectionString).Process(_day))
            ' After the first import, both the order and its one transaction drop from 18.5 to 15.
            _database.Execute("UPDATE Orders SET TotalSales = 15, TotalTend = 15")
            _database.Execute("UPDATE Transactions SET TranTotalPrice = 15")

            Assert.True(New iPOS(42, _database.ConnectionString).Process(_day))

            ' Version 0 is the original 18.5, version 1 reverses it with -18.5, and version 2
            ' writes the order again at 15.
            Assert.Equal({"0|18.5", "1|-18.5", "2|15"}, Rows("SELECT TransactionVersion, PollAmount FROM tbSalesMain WHERE RecordType = 'H' ORDER BY SalesMainID"))
            ' The reduction, 18.5 less 15 = 3.5, is written once under version 2.
            Assert.Equal({"2|3.5"}, Rows("SELECT TransactionVersion, PollAmount FROM tbSalesMain WHERE RecordSubType = 'Reduction'"))
        End Sub

        <Fact>
        Public Sub ReconciliationsAreWrittenOnceUnderTheirOffsetKeysAndADriverDropOfKeyOneIsRefused()
            ' The keys are 3 to 6 and 8; the DriverRec row with key 8 has DriverKey 1.
            _database.Execute("INSERT INTO CashRec VALUES (3, '14-Dec-2026 00:00:00', 43.5)")
            _database.Execute("INSERT INTO FloatRec VALUES (4, '14-Dec-2026 00:00:00', 200, 2)")
            _database.Execute("INSERT INTO SafeDrops VALUES (5, '14-Dec-2026 00:00:00', 0, 2)")
            _database.Execute("INSERT INTO DriverRec VALUES (6, '2026-12-14 21:00:00.000', -30, 'end of shift', 7)")
            _database.Execute("INSERT INTO DriverRec VALUES (8, '2026-12-14 21:30:00.000', -12, 'no driver', 1)")

            Assert.True(New iPOS(42, _database.ConnectionString).Process(_day))
            Assert.True(New iPOS(42, _database.ConnectionString).Process(_day))

            ' TransactionID is the source key offset by type: DayClose 3 becomes 1000003,
            ' DriverDrop 6 becomes 2000006, and RegisterClose 4 becomes 3000004. The drop of -30
            ' is stored as 30, with driver 7 as ClerkID. Neither the zero safe drop nor the drop
            ' with DriverKey 1 appears.
            Assert.Equal({"1000003|DayClose|43.5|0", "2000006|DriverDrop|30|7", "3000004|RegisterClose|200|0"},
                         Rows("SELECT TransactionID, RecordSubType, PollAmount, ClerkID FROM tbSalesMain WHERE RecordType = 'C' ORDER BY TransactionID"))
        End Sub

        <Fact>
        Public Sub ProductUpdateTheCentralServerCannotHandOverLeavesTheProductsAsTheyAre()
            ' The local server logs the calls it receives to eRetailer.log, which the assertion
            ' below searches.
            Using central As New StandIn("eRetailer", """" & IO.Path.Combine(_database.Folder, "eRetailer.log") & """")
                ' Sends the update's web service calls to the local server's port.
                LiveLinkConfiguration.WebService_URL = String.Format("http://127.0.0.1:{0}/eRetailer.asmx", central.Port)
                ' ProcessUpdate reports False, and the Products table stays as seeded.
                Assert.False(iPOSUpdateHelper.ProcessUpdate("iposproductupdate", "machine-1", "session", 42))

                ' The tabs around the name match GetiPOSProducts as a whole field in the log line.
                Assert.Contains(vbTab & "GetiPOSProducts" & vbTab, IO.File.ReadAllText(IO.Path.Combine(_database.Folder, "eRetailer.log")))
                Assert.Equal(3, _database.Rows("SELECT * FROM Products").Rows.Count)
            End Using
        End Sub

        <Fact>
        Public Sub ProductUpdateWithMxCodesWritesEachProductWithItsCode()
            ' MxCode writing is on for this test only; Dispose turns it off.
            LiveLinkConfiguration.iPOSProductsMxCodeEnabled = True
            _database.Execute("DROP TABLE Products")
            ' Products is recreated with the full column set the update writes, including MxCode.
            _database.Execute("CREATE TABLE Products (ProductKey INT, ProductName VARCHAR(50), ProductCode VARCHAR(20), Abbreviation VARCHAR(20), DepartmentKey INT, ProductGroupKey INT, Active INT, Child INT, Target VARCHAR(20), " &
                              "Qty INT, Price MONEY, Cost MONEY, TaxRate FLOAT, Variable INT, Percentage INT, DisplayOrder INT, Barcode VARCHAR(20), script VARCHAR(50), tooltip VARCHAR(50), BaseUnits VARCHAR(20), " &
                              "Amount FLOAT, CountFactor FLOAT, CountUnits VARCHAR(20), Yield FLOAT, BuildTo FLOAT, AutoOrder INT, MxCode INT)")
            Dim import As New iPOS(42, _database.ConnectionString) ' as 056 ProcessiPOS makes it, which points the iPOS statements at its database
            Dim update As New iPOSProduct()
            ' The list GetUpdate takes from the central server's reply, whose compression the placeholder licence refuses here.
            GetType(iPOSProduct).GetField("_productList", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(update, New ProductList From {
                New Product With {.ProductKey = 10, .ProductName = "Margherita", .DepartmentKey = 1, .Price = 15D, .MxCode = 501},
                New Product With {.ProductKey = 11, .ProductName = "Garlic Bread", .DepartmentKey = 1, .Price = 3.5D, .MxCode = 502}})

            Assert.True(update.ApplyUpdate())

            ' Each product keeps its key, name, price and MxCode: 501 and 502.
            Assert.Equal({"10|Margherita|15|501", "11|Garlic Bread|3.5|502"}, Rows("SELECT ProductKey, ProductName, Price, MxCode FROM Products ORDER BY ProductKey"))
        End Sub

        <Fact>
        Public Sub ProductUpdateUnderAGermanCultureKeepsTheFractionalPrice()
            _database.Execute("DROP TABLE Products")
            ' These are the same columns as the MxCode test but without MxCode, and the switch
            ' stays off.
            _database.Execute("CREATE TABLE Products (ProductKey INT, ProductName VARCHAR(50), ProductCode VARCHAR(20), Abbreviation VARCHAR(20), DepartmentKey INT, ProductGroupKey INT, Active INT, Child INT, Target VARCHAR(20), " &
                              "Qty INT, Price MONEY, Cost MONEY, TaxRate FLOAT, Variable INT, Percentage INT, DisplayOrder INT, Barcode VARCHAR(20), script VARCHAR(50), tooltip VARCHAR(50), BaseUnits VARCHAR(20), " &
                              "Amount FLOAT, CountFactor FLOAT, CountUnits VARCHAR(20), Yield FLOAT, BuildTo FLOAT, AutoOrder INT)")
            Dim import As New iPOS(42, _database.ConnectionString)
            Dim update As New iPOSProduct()
            GetType(iPOSProduct).GetField("_productList", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(update, New ProductList From {
                New Product With {.ProductKey = 11, .ProductName = "Garlic Bread", .DepartmentKey = 1, .Price = 3.5D}})
            ' The culture changes only around ApplyUpdate and is restored in Finally. The rest of
            ' the test and other tests run under the original culture.
            Dim culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
            Try
                Assert.True(update.ApplyUpdate())
            Finally
                Threading.Thread.CurrentThread.CurrentCulture = culture
            End Try

            ' German formatting writes 3.5 as 3,5; the stored price must still read 3.5.
            Assert.Equal({"11|Garlic Bread|3.5"}, Rows("SELECT ProductKey, ProductName, Price FROM Products"))
        End Sub

        <Fact>
        Public Sub StandardModeOrderWithItemsAndADiscountKeepsItsPayment()
            ' Standard mode stays on for this test only; Dispose turns it off.
            LiveLinkConfiguration.iPOSStandardMode = True
            _database.Execute("INSERT INTO Departments VALUES (36, 'Discounts')")
            ' Product 20 sits in department 36, Discounts, so its -1.85 transaction comes out as a
            ' discount.
            _database.Execute("INSERT INTO Products VALUES (20, 'Staff 10%', 36)")
            ' The order total 16.65 is the 18.5 item less the 1.85 discount.
            AddOrder(1001, 3, 5, 0, 16.65D, "2026-12-14 12:00:00.000", "2026-12-14 12:10:00.000")
            _database.Execute("INSERT INTO Transactions VALUES (1, 1001, 1, 'S', '', 1, 18.5, 18.5, 0, 0, 10, 5)")
            _database.Execute("INSERT INTO Transactions VALUES (2, 1001, 2, 'S', '', 1, -1.85, -1.85, 0, 0, 20, 5)")

            Assert.True(New iPOS(42, _database.ConnectionString).Process(_day))

            ' The discount becomes an F row, not an item, and the payment is the order total of
            ' 16.65.
            Assert.Equal({"I|Item|18.5", "F|Discount|-1.85", "F|Tax|1.5", "F|Payment|16.65"},
                         Rows("SELECT RecordType, RecordSubType, PollAmount FROM tbSalesMain WHERE RecordType IN ('I', 'F') AND TransactionID = 1001 ORDER BY SalesMainID"))
        End Sub

        <Fact>
        Public Sub BumpedOrderWithoutAMakeMonitorIsNotWrittenAgain()
            AddOrder(1001, 3, 5, 0, 18.5D, "2026-12-14 12:00:00.000", "2026-12-14 12:10:00.000")
            ' The order is bumped at 12:05 and has no make monitor (Monitor 0).
            _database.Execute("UPDATE Orders SET Monitor = 0, BumpDteTme = '2026-12-14 12:05:00.000'")
            _database.Execute("INSERT INTO Transactions VALUES (1, 1001, 1, 'S', '', 1, 18.5, 18.5, 0, 0, 10, 5)")

            Assert.True(New iPOS(42, _database.ConnectionString).Process(_day))
            Assert.True(New iPOS(42, _database.ConnectionString).Process(_day))

            ' There is a single version 0 header: the second run does not write the order again.
            Assert.Equal({"0|18.5"}, Rows("SELECT TransactionVersion, PollAmount FROM tbSalesMain WHERE RecordType = 'H' ORDER BY SalesMainID"))
        End Sub

        <Fact>
        Public Sub DayCloseIsReadUnderAGermanCulture()
            _database.Execute("INSERT INTO CashRec VALUES (3, '14-Dec-2026 00:00:00', 43.5)")
            Dim culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
            ' Under de-DE, with an English month name in the CashRec date, the day close must
            ' still be read.
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
            Try
                Assert.True(New iPOS(42, _database.ConnectionString).Process(_day))
            Finally
                Threading.Thread.CurrentThread.CurrentCulture = culture
            End Try

            ' This uses the same offset key as before: CashRec 3 is DayClose 1000003, with amount
            ' 43.5.
            Assert.Equal({"1000003|DayClose|43.5"}, Rows("SELECT TransactionID, RecordSubType, PollAmount FROM tbSalesMain WHERE RecordType = 'C'"))
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Resets the switches the tests turn on, including the one the constructor set, so
            ' other test classes start with them off.
            LiveLinkConfiguration.iPOSProductsMxCodeEnabled = False
            LiveLinkConfiguration.iPOSStandardMode = False
            LiveLinkConfiguration.iPOSSQLDataAccessEnabled = False
            _database.Dispose()
        End Sub

    End Class

End Namespace
