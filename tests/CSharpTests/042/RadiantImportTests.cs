/*
 * Runs the point-of-sale export imports end to end against files written into a private temporary
 * folder, then checks the rows they leave in tbSalesMain and where each file is moved. The
 * constructor points every import folder at that one folder, zeroes the delays, turns off archive
 * compression and leaves store 7 as the only row in tbStoreInfo; Dispose removes the folder. Poll
 * writes one or two files and then runs the transaction import followed by the punch import, the
 * way a single poll does. Rows reads results back through SQL, while Records hands one transaction
 * straight to the record builder with no file involved. The configuration is static, so each test
 * depends on the constructor setting it again.
 */
using System;
using System.Data.SqlClient;
using System.IO;
using System.Linq;
using Brinofen.Configuration;
using Brinofen.POS.Radiant;
using Brinofen.Services.LiveLink;
using LiveLink.Tests.ServicesLiveLink;
using Xunit;

namespace LiveLink.Tests.Radiant
{
    /// <summary>
    /// 042: the Radiant import as the core's poll runs it (RadiantConfiguration.Import = new
    /// RadiantPOS(); ProcessExportXMLFiles(), then PunchImport = new RadiantPunch() the same way) on
    /// export files in its folders, into tbSalesMain through the SQL Server stand-in.
    /// </summary>
    public class RadiantImportTests : IClassFixture<LiveLinkDatabase>, IDisposable
    {
        /// <summary>
        /// Business day that matches the business_date Header writes, used when reading sales back
        /// by day.
        /// </summary>
        private static readonly DateTime Day = new DateTime(2024, 3, 5);
        /// <summary>
        /// xUnit makes a new instance for each test, so each test gets its own folder; the "N"
        /// format writes the Guid as 32 hex digits with no hyphens.
        /// </summary>
        private readonly string _folder = Path.Combine(Path.GetTempPath(), "radiant042_" + Guid.NewGuid().ToString("N"));

        /// <summary>
        /// The sequence number's last digit becomes the end-time minute, so 5001 ends at 12:01:30
        /// and 5002 at 12:02:30. Extra is placed just before the closing tag, which is how tests
        /// add a status element. terminal_id 2 matches the 2 passed to GetTransactionRecords below.
        /// </summary>
        private static string Header(long sequence, int eventId, decimal debit, decimal tax, string extra = "") => $@"
    <TranHeader><tran_sequence_number>{sequence}</tran_sequence_number><business_date>2024-03-05T00:00:00</business_date>
      <event_id>{eventId}</event_id><terminal_id>2</terminal_id><operator_id>31</operator_id><operator_shift_id>4</operator_shift_id>
      <operator_first_name>Ann</operator_first_name><operator_last_name>Lee</operator_last_name><destination_id>1000003</destination_id>
      <debit_total>{debit}</debit_total><tax_total>{tax}</tax_total><start_time>2024-03-05T12:01:00</start_time>
      <end_time>2024-03-05T12:0{sequence % 10}:30</end_time><tran_finalized>1</tran_finalized>{extra}</TranHeader>";

        /// <summary>
        /// Each detail gets item_id 100 plus its number, with the same unit and extended price at
        /// quantity 1. Extra carries external_id for items, which comes back as the PLU code, or
        /// tender_type_id for tenders.
        /// </summary>
        private static string Line(int number, int eventId, string description, decimal price, string extra = "") => $@"
      <TranDetail><item_number>{number}</item_number><item_id>{100 + number}</item_id><event_id>{eventId}</event_id><description>{description}</description>
        <quantity>1</quantity><extended_quantity>1</extended_quantity><unit_price>{price}</unit_price><extended_price>{price}</extended_price>{extra}</TranDetail>";

        /// <summary>
        /// Two finalized sales, each paid in cash for price plus tax: 8.50 + 0.68 = 9.18 for 5001
        /// and 3.00 + 0.24 = 3.24 for 5002.
        /// </summary>
        private static readonly string TwoSales = $@"<?xml version=""1.0""?>
<TransactionExport Version=""1"">
  <Transaction>{Header(5001, 10190, 8.50m, 0.68m)}
    <DetailExport>{Line(1, 10109, "Sandwich", 8.50m, "<external_id>1001</external_id>")}{Line(2, 10118, "Cash", 9.18m, "<tender_type_id>1</tender_type_id>")}</DetailExport>
  </Transaction>
  <Transaction>{Header(5002, 10190, 3.00m, 0.24m)}
    <DetailExport>{Line(1, 10109, "Fries", 3.00m, "<external_id>1002</external_id>")}{Line(2, 10118, "Cash", 3.24m, "<tender_type_id>1</tender_type_id>")}</DetailExport>
  </Transaction>
</TransactionExport>";

        public RadiantImportTests()
        {
            Directory.CreateDirectory(_folder);
            // All five import folders share the test folder, so every import finds what Poll
            // writes and creates its Archive and Error subfolders under it.
            RadiantConfiguration.RadiantXMLFilePath = _folder;
            RadiantConfiguration.RadiantPunchXMLFilePath = _folder;
            RadiantConfiguration.RadiantLiteSumXMLFilePath = _folder;
            RadiantConfiguration.RadiantSOSXMLFilePath = _folder;
            RadiantConfiguration.RadiantDefOrderXMLFilePath = _folder;
            RadiantConfiguration.RadiantHistoricalDaysToProcess = 0;
            // With compression off, archived files keep their .xml names, which the archive
            // assertions match by pattern.
            RadiantConfiguration.RadiantCompressArchiveTLD = false;
            RadiantConfiguration.RadiantCompressArchiveLiteSum = false;
            RadiantConfiguration.RadiantCompressArchiveSOS = false;
            RadiantConfiguration.RadiantFileProcessDelay = 0;
            RadiantConfiguration.RadiantTransactionProcessDelay = 0;
            RadiantConfiguration.RadiantDBProcessDelay = 0;
            using (var connection = new SqlConnection(MxAppSettings.ConnectionString))
            {
                connection.Open();
                // The store table is emptied and left holding store 7, the entity every read in
                // this class asks for.
                new SqlCommand("DELETE FROM tbStoreInfo; INSERT INTO tbStoreInfo (StoreID) VALUES (7)", connection).ExecuteNonQuery();
            }
        }

        public void Dispose()
        {
            // A recursive delete also removes the Archive and Error subfolders the imports create.
            Directory.Delete(_folder, true);
        }

        private void Poll(string name, string text, string name2 = null, string text2 = null)
        {
            // Both files are written before either import runs, so all parts of a split export are
            // present in the same pass.
            File.WriteAllText(Path.Combine(_folder, name), text);
            if (name2 != null)
                File.WriteAllText(Path.Combine(_folder, name2), text2);
            new RadiantPOS().ProcessExportXMLFiles();
            new RadiantPunch().ProcessExportXMLFiles();
        }

        /// <summary>
        /// Each row reads as RecordType, RecordSubType, ClerkID, PLUCode and SubTypeDescription
        /// joined by spaces, in insertion order; a database null prints as nothing. The class
        /// fixture shares one database across tests, so each caller filters on a value no other
        /// test writes, such as its own clerk id.
        /// </summary>
        private static string[] Rows(string where)
        {
            using (var connection = new SqlConnection(MxAppSettings.ConnectionString))
            {
                connection.Open();
                // The filter text is appended to the query exactly as given, so callers pass fixed
                // conditions.
                var reader = new SqlCommand("SELECT RecordType, RecordSubType, ClerkID, PLUCode, SubTypeDescription FROM tbSalesMain WHERE " + where + " ORDER BY SalesMainID", connection).ExecuteReader();
                var rows = new System.Collections.Generic.List<string>();
                while (reader.Read())
                    rows.Add($"{reader[0]} {reader[1]} {reader[2]} {reader[3]} {reader[4]}");
                return rows.ToArray();
            }
        }

        private static Brinofen.BusinessObjects.LiveLink.SalesList Records(string transaction)
        {
            // The builder reads its entity id from this static field, so the field is set before
            // every call.
            RadiantTransactionRecords.EntityId = 7;
            var serializer = new System.Xml.Serialization.XmlSerializer(typeof(TransactionExportTransaction));
            // Header and details are wrapped in a Transaction element so the serializer receives
            // one whole transaction.
            return RadiantTransactionRecords.GetTransactionRecords((TransactionExportTransaction)serializer.Deserialize(new StringReader("<Transaction>" + transaction + "</Transaction>")), false);
        }

        [Fact]
        public void TranExport_WritesEachSaleWithItsItemAndTender_OnceOnly_AndArchivesTheFile()
        {
            // The same content is polled twice under two names, so both files are picked up and
            // archived.
            Poll("TranExport_20240305120500.xml", TwoSales);
            Poll("TranExport_20240305120600.xml", TwoSales);

            // Two archived files show that both polls ran, while the version check below shows the
            // repeat added no new version.
            Assert.Equal(2, Directory.GetFiles(Path.Combine(_folder, "Archive"), "TranExport_*.xml", SearchOption.AllDirectories).Length);
            var first = SalesMainService.GetTransactionRecords(7, Day, 2, 5001, 0);
            // The sale comes back as a header, a shift index of 4 (the header's
            // operator_shift_id), the net total, the item with PLU 1001 from its external_id, and
            // the tender as a negative amount.
            Assert.Equal(new[] { "H TransactionHeader Carry Out 8.50", "C ShiftIndex ShiftIndex 4.00", "F NetSalesTotal NetSalesTotal 8.50", "I FixedPriceItem 1001 8.50", "F TenderExempt Cash -9.18" },
                first.Select(s => $"{s.RecordType} {s.RecordSubType} {s.PLUCode} {s.PollAmount:0.00}"));
            // Control records are left out; the second sale gives header, net total and item at
            // 3.00 and the tender at -3.24.
            Assert.Equal(new[] { 3.00m, 3.00m, 3.00m, -3.24m }, SalesMainService.GetTransactionRecords(7, Day, 2, 5002, 0).Where(s => s.RecordType != "C").Select(s => s.PollAmount));
            // Version 1 of sale 5001 must be empty; the ?? fallback lets the check pass whether
            // the lookup gives null or an empty list.
            Assert.Empty(SalesMainService.GetTransactionRecords(7, Day, 2, 5001, 1) ?? new Brinofen.BusinessObjects.LiveLink.SalesList());
        }

        [Fact]
        public void ExportWithoutTransactionExportRoot_GoesToError_AndWritesNothing()
        {
            // The root is TranExport rather than TransactionExport, so the file is rejected.
            Poll("TranExport_20240305130000.xml", "<TranExport><Transaction /></TranExport>");

            Assert.Single(Directory.GetFiles(Path.Combine(_folder, "Error"), "TranExport_*.xml", SearchOption.AllDirectories));
            // Archive is never created because no file reached it.
            Assert.False(Directory.Exists(Path.Combine(_folder, "Archive")));
        }

        [Fact]
        public void LiteSumSplitInTwo_IsMerged_AndOpensTheCashierShift()
        {
            // A summary export in two parts named 1of2 and 2of2. The second part is an empty
            // document, and both are written before the run.
            Poll("LiteSumToThirdParty_Open_20240305_1of2.XML", @"<RadiantDocument CreationTimestamp=""2024-03-05T14:00:00"">
  <OperStatsByEmployeeShift><BusinessDate>2024-03-05</BusinessDate><OperatorId>41</OperatorId><OperatorLastName>Lee</OperatorLastName><OperatorFirstName>Ann</OperatorFirstName>
    <ShiftId>4</ShiftId><ShiftOpenTime>2024-03-05T08:00:00</ShiftOpenTime><ShiftStatus>Open</ShiftStatus></OperStatsByEmployeeShift></RadiantDocument>",
                "LiteSumToThirdParty_Open_20240305_2of2.XML", @"<RadiantDocument CreationTimestamp=""2024-03-05T14:00:01"" />");

            // Three files end up in Archive, one more than the two parts written.
            Assert.Equal(3, Directory.GetFiles(Path.Combine(_folder, "Archive"), "*", SearchOption.AllDirectories).Length);
            // Opening the shift for operator 41 gives one header and two control records.
            Assert.Equal(new[] { "H Cashier 41 CashierOpen Open", "C OperatorShift 41 OperatorShift Open", "C CashierOpen 41 OPShift_CashierOpened Open" }, Rows("ClerkID = 41"));
        }

        [Fact]
        public void LiteSumSplitIntoFourDigitParts_IsMerged_AndOpensTheCashierShift()
        {
            // The same export with four-digit part counters, which must merge just like the
            // one-digit form.
            Poll("LiteSumToThirdParty_Open_20240305_0001of0002.XML", @"<RadiantDocument CreationTimestamp=""2024-03-05T14:00:00"">
  <OperStatsByEmployeeShift><BusinessDate>2024-03-05</BusinessDate><OperatorId>44</OperatorId><OperatorLastName>Kim</OperatorLastName><OperatorFirstName>Bo</OperatorFirstName>
    <ShiftId>4</ShiftId><ShiftOpenTime>2024-03-05T08:00:00</ShiftOpenTime><ShiftStatus>Open</ShiftStatus></OperStatsByEmployeeShift></RadiantDocument>",
                "LiteSumToThirdParty_Open_20240305_0002of0002.XML", @"<RadiantDocument CreationTimestamp=""2024-03-05T14:00:01"" />");

            // GetFiles searches only the top folder here, so this shows that neither part was left
            // behind.
            Assert.Empty(Directory.GetFiles(_folder, "LiteSumToThirdParty_*"));
            Assert.Equal(new[] { "H Cashier 44 CashierOpen Open", "C OperatorShift 44 OperatorShift Open", "C CashierOpen 44 OPShift_CashierOpened Open" }, Rows("ClerkID = 44"));
        }

        [Fact]
        public void TaxReportCategoryOfTheAltTaxJurisdiction_IsCountedOnce()
        {
            // Category Food under the destination "Alt Tax Jurisdiction", dated a day after the
            // other tests' business day.
            Poll("LiteSumToThirdParty_Open_20240306_1of1.XML", @"<RadiantDocument CreationTimestamp=""2024-03-06T14:00:00"">
  <TaxReportCategory><BusinessDate>2024-03-06</BusinessDate><ReportCategory>Food</ReportCategory><Destination>Alt Tax Jurisdiction</Destination>
    <NetSales>12.34</NetSales><NetTax>0.99</NetTax></TaxReportCategory></RadiantDocument>");

            // Exactly one row carries the 12.34 net sales, so the category is not written twice;
            // the category name comes back uppercased in SubTypeDescription.
            Assert.Equal(new[] { "F TaxReportCategory 0 Alt Tax Jurisdiction FOOD" }, Rows("RecordSubType = 'TaxReportCategory' AND PollAmount = 12.34"));
        }

        [Fact]
        public void SOSExport_WritesTheOrderTimesUnderItsTransaction()
        {
            // One speed-of-service entry for sequence 6001 by operator 42, with a start time and a
            // pay time.
            Poll("SOSToThirdParty_20240305.XML", @"<RadiantDocument><SpeedOfService><BusinessDate>2024-03-05</BusinessDate><TranSequenceNumber>6001</TranSequenceNumber>
  <OperatorId>42</OperatorId><DestinationId>1000003</DestinationId><TranStartTime>2024-03-05T12:01:00</TranStartTime><TranStartTerminalId>2</TranStartTerminalId>
  <TranPayTime>2024-03-05T12:02:10</TranPayTime><TranPayTerminalId>2</TranPayTerminalId><ValidSOSTran>1</ValidSOSTran></SpeedOfService></RadiantDocument>");

            // The header is followed by one control record holding the start time and one holding
            // the pay time, each stored as its PLU code.
            Assert.Equal(new[] { "H SOS 42 CarryOut SOS", "C FirstItem 42 2024-03-05 12:01:00 StartTime", "C AmountTender 42 2024-03-05 12:02:10 PayTime" }, Rows("ClerkID = 42"));
        }

        [Fact]
        public void PunchExport_WritesATimeAndAttendanceRecordPerPunch()
        {
            // One punch for employee 43 on shift 4 under job 2.
            Poll("PunchExport_20240305.xml", @"<TimePunchExport Version=""1""><TimePunch><OraclePersonId>900</OraclePersonId><PosEmployeeNumber>43</PosEmployeeNumber>
  <PunchTimestamp>2024-03-05T07:55:00</PunchTimestamp><ShiftId>4</ShiftId><PunchType>5</PunchType><JobId>2</JobId><JobDescription>Crew</JobDescription></TimePunch></TimePunchExport>");

            // The punch becomes a single T row whose PLU code is 2, the punch's JobId.
            Assert.Equal(new[] { "T S 43 2 TimeAndAttendance_ClockIn" }, Rows("ClerkID = 43"));
        }

        [Fact]
        public void DeferredOrder_IsStoredAsTheFutureOrderTheCoreSends()
        {
            // The pickup time is two days after the current time, so the order is in the future
            // whenever the test runs; amounts carry a currency sign.
            Poll("DefOrderExport_1.xml", $@"<DeferredOrderExport Version=""1""><DeferredOrder><DefOrderHeader><tran_sequence_number>7001</tran_sequence_number>
  <description>CARRY OUT</description><pickup_datetime>{DateTime.Now.AddDays(2):yyyy-MM-ddTHH:mm:ss}</pickup_datetime><customer_name>Bo</customer_name><tran_total>$12.50</tran_total><status>Open</status></DefOrderHeader>
  <DetailExport><DefOrderDetail><description>Tray</description><extended_quantity>2</extended_quantity><extended_price>$12.50</extended_price><external_id>3001</external_id></DefOrderDetail></DetailExport></DeferredOrder></DeferredOrderExport>");

            // Single fails unless exactly one unsynced future order is in the database.
            var order = ExtendedPOSDataService.SelectUnSyncedItems(Brinofen.BusinessObjects.LiveLink.ExtendedPOSData.ActionTypeEnum.FutureOrder).Single();
            Assert.Equal(7001, order.POSTransactionId);
            // The detail's external_id is carried into the stored order data as its sales item
            // code.
            Assert.Contains("<SalesItemCode>3001</SalesItemCode>", order.POSData);
        }

        [Fact]
        public void CancelledSale_GivesOnlyACancelledTotal_AndVoidedOrCancelledLinesAreDroppedOrBookedAsCancelled()
        {
            // A header with status 8 and one item. The result has header, shift index, net total
            // and a cancelled total, and no item record.
            var cancelled = Records(Header(5101, 10190, 4m, 0m, "<status>8</status>") + "<DetailExport>" + Line(1, 10109, "Tea", 4m, "<external_id>1</external_id>") + "</DetailExport>");
            Assert.Equal(new[] { "TransactionHeader", "ShiftIndex", "NetSalesTotal", "CanceledSalesTotal" }, cancelled.Select(s => s.RecordSubType));

            // The first line is marked item_canceled 1; the second is marked item_canceled 2 with
            // cancel_status 8.
            var lines = Records(Header(5102, 10190, 4m, 0m) + "<DetailExport>" + Line(1, 10109, "Tea", 4m, "<external_id>1</external_id><item_canceled>1</item_canceled>")
                + Line(2, 10109, "Cake", 2m, "<external_id>2</external_id><item_canceled>2</item_canceled><cancel_status>8</cancel_status>") + "</DetailExport>");
            // Skip(3) passes over the header, shift index and net total. Of the two lines, only
            // the second remains, booked as a cancelled detail.
            Assert.Equal(new[] { "F CanceledDetail OrderCancel" }, lines.Skip(3).Select(s => $"{s.RecordType} {s.RecordSubType} {s.SubTypeDescription}"));
        }

        [Fact]
        public void OpenSale_IsHeldAsAnOpenTotal_AndOperatorSignInBecomesAControlRecord()
        {
            // The same header, with tran_finalized switched to 0 by text replacement.
            var open = Records(Header(5201, 10190, 4m, 0m).Replace("<tran_finalized>1</tran_finalized>", "<tran_finalized>0</tran_finalized>")
                + "<DetailExport>" + Line(1, 10109, "Tea", 4m, "<external_id>1</external_id>") + "</DetailExport>");
            // The header gets sequence -1, and the sale is held under NetSalesOpen beside
            // NetSalesTotal, both at sequence 0, with no shift index or item record.
            Assert.Equal(new[] { "H -1", "NetSalesOpen 0", "NetSalesTotal 0" }, open.Select(s => (s.RecordType == "H" ? "H" : s.RecordSubType) + " " + s.SequenceNo));

            // A header with event id 10188, status 3 and no details at all.
            var signIn = Records(Header(5202, 10188, 0m, 0m, "<status>3</status>"));
            // Only the last record is checked: the sign-in becomes a control record.
            Assert.Equal("C SignIn SignIn", signIn.Select(s => $"{s.RecordType} {s.RecordSubType} {s.SubTypeDescription}").Last());
        }

        [Fact]
        public void Listener_RaisesFileCreatedForANewLiteSumExport_AndNothingOnceStopped()
        {
            var listener = new RadiantListener();
            // The event handler sets this, and the test blocks on it instead of polling.
            var raised = new System.Threading.ManualResetEventSlim();
            string name = null;
            listener.FileCreated += (sender, e) => { name = e.Name; raised.Set(); };
            listener.Start();
            // Written after Start, so the listener sees it as a new file.
            File.WriteAllText(Path.Combine(_folder, "LiteSumToThirdParty_Open_1.xml"), "<RadiantDocument />");

            // Up to 15 seconds are allowed for the event to arrive.
            Assert.True(raised.Wait(15000));
            Assert.Equal("LiteSumToThirdParty_Open_1.xml", name);
            listener.Stop();
            // Reset clears the first signal, so any later event would show.
            raised.Reset();
            File.WriteAllText(Path.Combine(_folder, "LiteSumToThirdParty_Open_2.xml"), "<RadiantDocument />");
            // Two seconds with no event show that the stopped listener raises nothing more.
            Assert.False(raised.Wait(2000));
        }

        [Fact]
        public void ChecksumForADayThatWasNotPolled_IsStoredAsFailed_AndClosesTheDay()
        {
            // The constructor does not set this flag, so the test sets it before polling.
            RadiantConfiguration.RadiantTLDReexportOnChecksumMismatch = false;
            // A checksum for a day no sales file covered, claiming two transactions totalling
            // 11.50.
            Poll("ExportChecksum_20240307.xml", @"<ExportChecksum Version=""1""><business_date>2024-03-07</business_date><open_time>2024-03-07T06:00:00</open_time>
  <closed_time>2024-03-07T23:00:00</closed_time><tran_count>2</tran_count><debit_total>11.50</debit_total><detail_count>4</detail_count></ExportChecksum>");

            // The day gets the checksum item, its count, its amount and a failed validation,
            // followed by an End header and a summary generated for the close of day.
            Assert.Equal(new[] { "I EODChecksum 0 EODChecksum EODChecksum", "F RadiantChecksumTotalCount 0 RadiantChecksumTotalCount RadiantChecksumTotalCount",
                "F RadiantChecksumTotalAmount 0 RadiantChecksumTotalAmount RadiantChecksumTotalAmount", "F RadiantChecksumValidation 0 EODChecksumFailed RadiantChecksumValidation",
                "H End 0 End Generated EOD", "SalesSummary End 0 End Generated EOD" }, Rows("BusinessDay >= '2024-03-07' AND BusinessDay < '2024-03-08'"));
        }
    }
}
