Imports System.Globalization
Imports Brinofen.POS.Common
Imports Brinofen.POS.MicrosoftRMS
Imports Xunit

''' <summary>
''' The Microsoft RMS import as 056 runs it: RMSConfiguration.Import = New MicrosoftRMS.RMS(entity),
''' then Process(), with the RMS store tables and the LiveLink tables both on the SQL Server stand-in.
''' </summary>
Public Class RMSTests
    Implements IDisposable

    ''' <summary>
    ''' Each test gets its own database, because xUnit builds a new instance for every test.
    ''' </summary>
    Private ReadOnly _db As New SqlStandIn()
    ''' <summary>
    ''' All seeded times fall on yesterday's date. It is formatted with the invariant culture so the
    ''' SQL literals read the same whatever the machine culture.
    ''' </summary>
    Private ReadOnly _day As String = DateTime.Today.AddDays(-1).ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)

    Public Sub New()
        ' The store tables and the LiveLink tables share one database, so the import reads and
        ' writes through the same server.
        LiveLinkConfiguration.RMSConnectionString = _db.ConnectionString
        ' Department 2 has this name, which makes item 12 (WRAP) a non-sales item.
        LiveLinkConfiguration.RMSNonSalesDepartment = "Services"
        ' Transaction 1002 recalls order 55 with RecallType 1. Tender entry 3 has no transaction
        ' but points to order history 501 of order 55. Drop 31 uses reason type 8 and drop 32 uses
        ' reason type 5. Batch 7 closes at 22:00 with sales of 200, and time card 91 covers 8
        ' hours.
        _db.Execute(
            "CREATE TABLE cashier (ID int, Name nvarchar(30))",
            "INSERT INTO cashier VALUES (3, 'BOB')",
            "CREATE TABLE customer (ID int, AccountNumber nvarchar(20))",
            "INSERT INTO customer VALUES (9, 'AC9')",
            "CREATE TABLE batch (BatchNumber int, RegisterID int, OpeningTime datetime, ClosingTime datetime, LastUpdated datetime, Sales money)",
            $"INSERT INTO batch VALUES (7, 2, '{_day} 07:00:00', '{_day} 22:00:00', '{_day} 22:00:00', 200)",
            "CREATE TABLE [transaction] (TransactionNumber int, StoreID int, BatchNumber int, Time datetime, Total money, SalesTax money, CashierID int, " &
            "CustomerID int, Status int, ExchangeID int, RecallID int, RecallType int)",
            $"INSERT INTO [transaction] VALUES (1001, 1, 7, '{_day} 10:00:00', 16.5, 1.5, 3, 9, 1, 0, 0, 0), (1002, 1, 7, '{_day} 11:00:00', -5.5, -0.5, 3, 9, 1, 0, 55, 1)",
            "CREATE TABLE department (ID int, Name nvarchar(30))",
            "INSERT INTO department VALUES (1, 'Stationery'), (2, 'Services')",
            "CREATE TABLE item (ID int, ItemLookupCode nvarchar(20), Description nvarchar(30), DepartmentID int)",
            "INSERT INTO item VALUES (11, 'PEN', 'Pen', 1), (12, 'WRAP', 'Gift wrap', 2)",
            "CREATE TABLE transactionEntry (ID int, TransactionNumber int, ItemID int, Price money, FullPrice money, Quantity float, SalesTax money)",
            "INSERT INTO transactionEntry VALUES (1, 1001, 11, 5, 6, 2, 1.0), (2, 1001, 12, 5, 5, 1, 0.5), (3, 1002, 11, 5, 5, -1, -0.5)",
            "CREATE TABLE tenderEntry (ID int, TransactionNumber int, OrderHistoryID int, TenderID int, Description nvarchar(20), Amount money, " &
            "CashBackSurcharge money, DebitSurcharge money, RoundingError money)",
            "INSERT INTO tenderEntry VALUES (1, 1001, 0, 1, 'Cash', 16.5, 0, 0, 0), (2, 1002, 0, 1, 'Cash', -5.5, 0, 0, 0), (3, 0, 501, 1, 'Cash', 20, 0, 0, 0)",
            "CREATE TABLE [order] (ID int, CustomerID int, Closed bit)",
            "INSERT INTO [order] VALUES (55, 9, 0)",
            "CREATE TABLE orderHistory (ID int, TransactionNumber int, OrderID int, CashierID int, BatchNumber int, Date datetime, DeltaDeposit money)",
            $"INSERT INTO orderHistory VALUES (501, NULL, 55, 3, 7, '{_day} 09:00:00', 0)",
            "CREATE TABLE ReasonCode (ID int, Description nvarchar(30), Type int)",
            "INSERT INTO ReasonCode VALUES (1, 'Bank drop', 8), (2, 'Till count', 5)",
            "CREATE TABLE dropPayout (ID int, CashierID int, BatchNumber int, Time datetime, Amount money, Comment nvarchar(30), ReasonCodeID int)",
            $"INSERT INTO dropPayout VALUES (31, 3, 7, '{_day} 15:00:00', 100, '', 1), (32, 3, 7, '{_day} 16:00:00', 10, '', 2)",
            "CREATE TABLE timeCard (ID int, CashierID int, RegisterID int, TimeIn datetime, TimeOut datetime, Hours float)",
            $"INSERT INTO timeCard VALUES (91, 3, 2, '{_day} 08:00:00', '{_day} 16:00:00', 8)")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _db.Dispose()
    End Sub

    ''' <summary>
    ''' Each row becomes "type/subtype/amount/count/PLU/PLU id", with the amount at two decimals
    ''' under the invariant culture, in write order.
    ''' </summary>
    Private Function Rows(transactionId As Integer) As String()
        Return _db.Query("SELECT RecordType, RecordSubType, PollAmount, PollCount, PLUCode, PLUCodeID FROM tbSalesMain WHERE TransactionID = " & transactionId & " ORDER BY SalesMainID").
            Rows.Cast(Of DataRow)().Select(Function(r) String.Format(CultureInfo.InvariantCulture, "{0}/{1}/{2:0.00}/{3}/{4}/{5}", r(0), r(1), r(2), r(3), r(4), r(5))).ToArray()
    End Function

    <Fact>
    Public Sub Process_WritesEveryRecordKindOnce()
        Dim configuration As New RMSConfiguration()
        configuration.Import = New MicrosoftRMS.RMS(12)

        ' In 1001 the pen sells at 5 against a full price of 6, with a quantity of 2. That gives
        ' an item amount of 10.00 and a discount of (6 - 5) × 2 = 2.00. The wrap adds 5.00 as a
        ' non-sales item, and tax is the transaction's SalesTax of 1.50.
        Assert.True(configuration.Import.Process())

        ' A sale below full price adds a discount row; an entry of a non-sales department is a
        ' non-sales item; a negative quantity is a return; a recalled order is linked.
        Assert.Equal({"H//16.50/1/1/0", "I//10.00/2/PEN/11", "F/Discount/2.00/2/PEN/11", "I/NonSalesItem/5.00/1/WRAP/12", "F/Tax/1.50/1//0", "F/Payment/16.50/1/Cash/1"}, Rows(1001))
        ' A quantity of -1 at a price of 5 gives a Return row of -5.00 with a count of -1. The
        ' link row carries order 55 in the PLU id field.
        Assert.Equal({"H//-5.50/1/1/0", "I/Return/-5.00/-1/PEN/11", "F/Tax/-0.50/1//0", "F/Payment/-5.50/1/Cash/1", "F/LayByOrderLink/0.00/1//55"}, Rows(1002))
        ' The repayment is written under order 55's ID, not a transaction number: 20.00 as a
        ' payment and 20.00 as a LayByRepayment.
        Assert.Equal({"H//0.00/0//55", "F/Payment/20.00/1/Cash/1", "F/LayByRepayment/20.00/1//0"}, Rows(55))
        ' Reason type 8 makes drop 31 a DrawerSkim of 100.00, labelled with the reason's
        ' description.
        Assert.Equal({"H//0.00/0//0", "C/DrawerSkim/100.00/1/Bank drop/1"}, Rows(31))
        Assert.Empty(Rows(32)) ' a reason of neither drop nor payout type writes nothing
        ' Batch 7 gives a DayClose for its Sales of 200.00, with the batch number as the PLU id.
        ' The PLU text is the close time, and its month name follows the current culture because
        ' no culture is passed to ToString.
        Assert.Equal({"H//0.00/0//0", "C/DayClose/200.00/0/" & Date.Parse(_day).ToString("yyyy-MMM-dd") & " 22:00:00/7"}, Rows(7))
        ' Time card 91 gives a start row and an end row, and the end row's count is the card's 8
        ' hours.
        Assert.Equal({"T/S/0.00/0//0", "T/E/0.00/8//0"}, Rows(91))
        ' The header stores the customer's AccountNumber rather than customer ID 9.
        Assert.Equal("AC9", _db.Query("SELECT CustomerID FROM tbSalesMain WHERE TransactionID = 1001 AND RecordType = 'H'").Rows(0)(0))

        ' Every record read is kept in tbMxRMSTransaction, so a second run reads and writes nothing.
        Dim written As Integer = _db.Query("SELECT * FROM tbSalesMain").Rows.Count
        ' A new instance is used so that nothing carried in the first instance could stop the
        ' second run from writing.
        Assert.True(New MicrosoftRMS.RMS(12).Process())
        Assert.Equal(written, _db.Query("SELECT * FROM tbSalesMain").Rows.Count)
        Assert.Equal(8, _db.Query("SELECT * FROM tbMxRMSTransaction").Rows.Count)
    End Sub

    <Fact>
    Public Sub Process_WritesEachCategoryOfAStockTakeNotYetStored()
        ' Take 1 counts a pen (category 1) and a gift wrap (category 2); category 1's header,
        ' -100001 at the close time, is stored already.
        _db.Execute(
            "ALTER TABLE item ADD CategoryID int",
            "UPDATE item SET CategoryID = ID - 10",
            "CREATE TABLE category (ID int, Name nvarchar(30))",
            "INSERT INTO category VALUES (1, 'Pens'), (2, 'Wrapping')",
            "CREATE TABLE physicalInventory (ID int, OpenTime datetime, CloseTime datetime, Code nvarchar(20), Description nvarchar(30))",
            $"INSERT INTO physicalInventory VALUES (1, '{_day} 17:00:00', '{_day} 18:00:00', 'T1', 'Stock take')",
            "CREATE TABLE physicalInventoryEntry (ID int, PhysicalInventoryID int, ItemID int, CountTime datetime, QuantityCounted float)",
            $"INSERT INTO physicalInventoryEntry VALUES (1, 1, 11, '{_day} 17:10:00', 40), (2, 1, 12, '{_day} 17:20:00', 6)",
            $"INSERT INTO tbSalesMain (RecordType, RecordSubType, EntityID, TransactionID, PollDate, PollCount, PollAmount, Synced) VALUES ('H', '', 12, -100001, '{_day} 18:00:00', 0, 0, 0)")
        ' The flag is shared configuration, so it is reset in Finally so that other tests run with
        ' stock counts turned off.
        LiveLinkConfiguration.RMSInventoryCountEnabled = True
        Try
            Assert.True(New MicrosoftRMS.RMS(12).Process())
        Finally
            LiveLinkConfiguration.RMSInventoryCountEnabled = False
        End Try

        ' Category 1's header was stored beforehand, so nothing is added for it and only the
        ' seeded row remains.
        Assert.Single(Rows(-100001))
        ' Category 2 of take 1 is written under -200001, next to -100001 for category 1. Its only
        ' entry is the 6 wraps counted.
        Assert.Equal({"H//0.00/0/Stock take/0", "P/StockEntry/0.00/6/WRAP/12"}, Rows(-200001))
        ' The take is recorded once in tbMxRMSTransaction, which keeps the next run from reading
        ' it again.
        Assert.Single(_db.Query("SELECT * FROM tbMxRMSTransaction WHERE ID = 1 AND Type = 'PhysicalInventory'").Rows)
    End Sub

    <Fact>
    Public Sub Process_WritesTheShiftEndOfACardFirstReadWhileItsCashierWasClockedIn()
        ' With no TimeOut and no hours, the cashier is still clocked in.
        _db.Execute("UPDATE timeCard SET TimeOut = NULL, Hours = 0")
        Assert.True(New MicrosoftRMS.RMS(12).Process())
        ' Only the start row is written while the card is open.
        Assert.Equal({"T/S/0.00/0//0"}, Rows(91))

        ' Closing the card changes the same row that was already read once.
        _db.Execute($"UPDATE timeCard SET TimeOut = '{_day} 16:00:00', Hours = 8")
        Assert.True(New MicrosoftRMS.RMS(12).Process())

        ' The end row is added on the next run, and the start row is not written a second time.
        Assert.Equal({"T/S/0.00/0//0", "T/E/0.00/8//0"}, Rows(91))
    End Sub

End Class
