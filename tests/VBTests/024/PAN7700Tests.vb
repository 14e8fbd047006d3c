Imports Brinofen.POS.Common
Imports Brinofen.POS.Panasonic
Imports LiveLink.VBTests.PosImports
Imports Xunit

Namespace Panasonic

    ''' <summary>
    ''' The Panasonic job as 056 runs it: modSetup creates the sync procedure, then each poll runs
    ''' it. The SMP journal tables sit beside tbSalesMain in the SQL Server stand-in, which answers
    ''' for both databases. EJOrder already has the IsSynced column that the first setup adds, as on
    ''' every later start.
    ''' </summary>
    Public Class PAN7700Tests

        ''' <summary>
        ''' Gives store 7 and register 1 in tbStoreInfo, which is where EntityID 7 in the copied
        ''' rows comes from. It then creates each journal table with the columns the sync procedure
        ''' reads.
        ''' </summary>
        Private Shared Sub CreateJournal(database As SalesDatabase)
            database.Execute("INSERT INTO tbStoreInfo (StoreID, RegisterID) VALUES (7, 1)")
            database.Execute("CREATE TABLE SMP.dbo.EJTransaction (ejt_nID int, ejt_nCashierID int, empl_sCashierName nvarchar(50), ejt_dtEndTime datetime)")
            database.Execute("CREATE TABLE SMP.dbo.EJOrder (ejt_nID int, dest_nID int, dest_sDescription nvarchar(50), ejo_dtStartTime datetime, ejo_mSubTotal money, ejo_bPaid bit, ejo_bTraining bit, ejo_bAllVoid bit, ejo_bOverring bit, ejo_bWaste bit, IsSynced int)")
            database.Execute("CREATE TABLE SMP.dbo.EJOrderDetail (ejt_nID int, ordd_nSequence int, odt_nOrderDetailTypeID int, ejodc_nOrderDetailCategoryID int, plu_nPLU int, plu_sDescription nvarchar(50), ejod_nReceiptQuantity int, ejod_mAmount money, ejod_bApplyTax1 bit, ejod_bApplyTax2 bit, ejod_bApplyTax3 bit, ejod_bPromo bit, desc_nID int, desc_sDescription nvarchar(50))")
            database.Execute("CREATE TABLE SMP.dbo.EJOrderDetailCategory (ejodc_nOrderDetailCategoryID int, ejodc_sDescription nvarchar(50))")
            database.Execute("CREATE TABLE SMP.dbo.EJOrderDetailType (odt_nOrderDetailTypeID int, odt_sDescription nvarchar(50))")
            database.Execute("CREATE TABLE SMP.dbo.EJOrderTender (ejt_nID int, finc_nFinalizeCodeID int, finc_sDescription nvarchar(50), ejot_mAmount money)")
            database.Execute("CREATE TABLE SMP.dbo.EJOrderSpeed (ejt_nID int, sost_nID int, ejso_dtTime datetime)")
            database.Execute("CREATE TABLE SMP.dbo.SpeedOfServiceType (sost_nID int, sost_sDescription nvarchar(50))")
        End Sub

        Private Shared Sub AddOrder(database As SalesDatabase, id As Integer, destination As Integer, total As String, paid As Integer, itemPlu As Integer, itemAmount As String, tender As String)
            ' The minute is id Mod 10, so orders 1001, 1002 and 1003 get minutes 1, 2 and 3. Ids
            ' that differ by a multiple of 10 would share a time.
            Dim time As String = "2026-12-14 12:0" & (id Mod 10) & ":00"
            database.Execute(String.Format("INSERT INTO SMP.dbo.EJTransaction VALUES ({0}, 3, 'Ann', '{1}')", id, time))
            ' IsSynced starts as NULL, so every new order counts as not yet synced. total and paid
            ' go in unquoted, so they must be SQL numeric literals.
            database.Execute(String.Format("INSERT INTO SMP.dbo.EJOrder VALUES ({0}, {1}, 'DEST{1}', '{2}', {3}, {4}, 0, 0, 0, 0, NULL)", id, destination, time, total, paid))
            database.Execute(String.Format("INSERT INTO SMP.dbo.EJOrderDetail VALUES ({0}, 1, 1, NULL, {1}, 'PLU{1}', 1, {2}, 0, 1, 0, 0, 0, NULL)", id, itemPlu, itemAmount))
            ' Every tender uses finalize code 2510 and the order total. That is why each F row
            ' carries PLUCodeID 2510 and the order's amount.
            database.Execute(String.Format("INSERT INTO SMP.dbo.EJOrderTender VALUES ({0}, 2510, '{1}', {2})", id, tender, total))
        End Sub

        <Fact>
        Public Sub PaidOrdersAreCopiedOnceAndMarkedSynced()
            Using database As New SalesDatabase()
                ' The database name is shared configuration. It is set before setup because the
                ' procedure names the SMP tables.
                LiveLinkConfiguration.PanasonicDatabaseName = "SMP"
                CreateJournal(database)
                AddOrder(database, 1001, 1, "5.50", 1, 11, "5.50", "CASH")
                AddOrder(database, 1002, 2, "3.20", 1, 12, "3.20", "EFT")
                AddOrder(database, 1003, 1, "9.99", 0, 13, "9.99", "CASH")
                ' The unpaid order is an overring: like its other rows, its Overring row waits until it is paid.
                database.Execute("UPDATE SMP.dbo.EJOrder SET ejo_bOverring = 1 WHERE ejt_nID = 1003")

                ' Setup has to run first: ImportData calls the procedure created here.
                Assert.True(PAN7700.PAN7700_CreateStoredProcedures())
                Assert.True(PAN7700.PAN7700_ImportData())
                ' The second poll copies nothing new, because the first marked the paid orders
                ' synced. Each expected row therefore appears once.
                Assert.True(PAN7700.PAN7700_ImportData())

                Dim rows = database.Rows("SELECT RecordType, RecordSubType, TransactionID, EntityID, PLUCodeID, PollAmount, ApplyTax, Synced FROM tbSalesMain ORDER BY TransactionID, RecordType")
                Assert.Equal({
                    "F P 1001 7 2510 5.5  0", "H  1001 7 1 5.5  0", "I  1001 7 11 5.5 1 0",
                    "F P 1002 7 2510 3.2  0", "H  1002 7 2 3.2  0", "I  1002 7 12 3.2 0 0"},
                    rows.Rows.Cast(Of DataRow)().Select(Function(row) String.Join(" ", SalesDatabase.Fields(row))).ToArray())
                ' The two paid orders read 1, while the unpaid one reads 99, and no tbSalesMain
                ' row has its id.
                Assert.Equal({"1001 1", "1002 1", "1003 99"}, database.Rows("SELECT ejt_nID, IsSynced FROM SMP.dbo.EJOrder ORDER BY ejt_nID").Rows.Cast(Of DataRow)().Select(Function(row) String.Join(" ", SalesDatabase.Fields(row))).ToArray())
            End Using
        End Sub

        <Fact>
        Public Sub FirstSetupUnderAnotherCultureMarksOldOrdersSynced()
            ' Thread culture outlives the test, so it is saved here and put back in the Finally
            ' block.
            Dim culture = Threading.Thread.CurrentThread.CurrentCulture
            Using database As New SalesDatabase()
                LiveLinkConfiguration.PanasonicDatabaseName = "SMP"
                CreateJournal(database)
                AddOrder(database, 1001, 1, "5.50", 1, 11, "5.50", "CASH")
                ' This UPDATE has no WHERE clause, but only order 1001 exists yet, so only that
                ' order moves back 30 days. The invariant format keeps the literal readable by the
                ' database.
                database.Execute("UPDATE SMP.dbo.EJOrder SET ejo_dtStartTime = '" & DateTime.Now.AddDays(-30).ToString("yyyy-MM-dd HH:mm:ss", Globalization.CultureInfo.InvariantCulture) & "'")
                AddOrder(database, 1002, 2, "3.20", 1, 12, "3.20", "EFT")
                ' Order 1002 is moved back one day, so it falls after the cutoff that the first
                ' install applies.
                database.Execute("UPDATE SMP.dbo.EJOrder SET ejo_dtStartTime = '" & DateTime.Now.AddDays(-1).ToString("yyyy-MM-dd HH:mm:ss", Globalization.CultureInfo.InvariantCulture) & "' WHERE ejt_nID = 1002")
                ' A first install: the journal has no IsSynced column yet.
                database.Execute("ALTER TABLE SMP.dbo.EJOrder DROP COLUMN IsSynced")

                Try
                    ' Under ru-RU, dates and decimals format differently from the invariant
                    ' culture. Running setup here checks that its culture-dependent text still
                    ' works.
                    Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("ru-RU")
                    ' Setup runs again at the next start, when the column is already there.
                    PAN7700.PAN7700_CreateStoredProcedures()
                    Assert.True(PAN7700.PAN7700_CreateStoredProcedures())
                    Assert.True(PAN7700.PAN7700_ImportData())
                Finally
                    Threading.Thread.CurrentThread.CurrentCulture = culture
                End Try

                ' The month-old order was there before the install: only the new one is copied.
                Assert.Equal({"1002"}, database.Rows("SELECT DISTINCT TransactionID FROM tbSalesMain").Rows.Cast(Of DataRow)().Select(Function(row) String.Join(" ", SalesDatabase.Fields(row))).ToArray())
            End Using
        End Sub

    End Class

End Namespace
