/*
 * Builds ARTS POSLog and time-punch XML files in a temporary folder, runs them through the import
 * classes and checks the rows that come out. The templates for a sale, a tender-control
 * transaction and a bare retail transaction take their variable parts through string.Format
 * placeholders. PosLog wraps transactions in one POSLog root with a batch. Convert parses the file
 * and builds the records for each transaction, and Rows turns each sales row into a pipe-separated
 * string so a whole record sequence can be compared in one assertion. The constructor creates a
 * fresh folder for each test instance, and Dispose deletes it with its contents.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Brinofen.ARTS;
using Brinofen.ARTS.Exceptions;
using Xunit;

namespace LiveLink.Tests.ARTS
{
    public class ArtsTests : IDisposable
    {
        /// <summary>
        /// The GUID suffix gives each test class instance its own folder, so files from different
        /// tests do not collide.
        /// </summary>
        readonly string _dir = Path.Combine(Path.GetTempPath(), "arts052_" + Guid.NewGuid().ToString("N"));

        /// <summary>
        /// In this sale template, {0} is the TransactionStatus attribute and {1} is inserted after
        /// the Foodservice element, which the tests use for extension elements such as the service
        /// type. One transaction yields item, condiment modifier, discount, tax and cash payment
        /// rows.
        /// </summary>
        const string Sale = @"<Transaction><RetailStoreID>42</RetailStoreID><WorkstationID>3</WorkstationID><SequenceNumber>1001</SequenceNumber>
  <BusinessDayDate>2024-05-06</BusinessDayDate><POSLogDateTime>2024-05-06T12:30:15</POSLogDateTime>
  <OperatorID OperatorName=""Jane"" WorkerID=""7"">7</OperatorID><ReceiptNumber>555</ReceiptNumber>
  <RetailTransaction TransactionStatus=""{0}""><TransactionCount>1</TransactionCount>
    <LineItem><SequenceNumber>1</SequenceNumber><Sale>
      <POSIdentity><POSItemID>1234</POSItemID></POSIdentity><Description>Burger</Description><ExtendedAmount>5.00</ExtendedAmount>
      <ExtendedDiscountAmount>0.50</ExtendedDiscountAmount><Quantity>1</Quantity>
      <RetailPriceModifier><SequenceNumber>2</SequenceNumber><Amount>0.50</Amount><ReasonCode>Promo</ReasonCode></RetailPriceModifier>
      <Tax><Amount>0.40</Amount><Reason>GST</Reason></Tax>
      <Item Action=""No""><POSIdentity><POSItemID>77</POSItemID></POSIdentity><Description>Onion</Description><ExtendedAmount>0</ExtendedAmount><Quantity>1</Quantity></Item>
    </Sale></LineItem>
    <LineItem><SequenceNumber>3</SequenceNumber><Tax><Amount>0.40</Amount><Reason>GST</Reason></Tax></LineItem>
    <LineItem><SequenceNumber>4</SequenceNumber><Tender TenderType=""Cash""><Amount>4.90</Amount><ReasonCode>CASH</ReasonCode></Tender></LineItem>
    <Total TotalType=""TransactionGrandAmount"">4.90</Total><Foodservice DestinationType=""EatIn"" />{1}
  </RetailTransaction></Transaction>";

        /// <summary>
        /// In this tender-control template, {0} receives the control elements, placed after the
        /// operator inside TenderControlTransaction.
        /// </summary>
        const string Float = @"<Transaction><RetailStoreID>42</RetailStoreID><WorkstationID>3</WorkstationID><SequenceNumber>1002</SequenceNumber>
  <POSLogDateTime>2024-05-06T13:00:00</POSLogDateTime><ReceiptNumber>556</ReceiptNumber>
  <TenderControlTransaction><OperatorID OperatorName=""Bob"" WorkerID=""9"">9</OperatorID>{0}</TenderControlTransaction></Transaction>";

        /// <summary>
        /// A bare tendered retail transaction whose {0} takes LineItem elements, so a test can look
        /// at one kind of line on its own.
        /// </summary>
        const string Lines = @"<Transaction><RetailStoreID>42</RetailStoreID><WorkstationID>3</WorkstationID><SequenceNumber>1003</SequenceNumber>
  <POSLogDateTime>2024-05-06T14:00:00</POSLogDateTime><ReceiptNumber>557</ReceiptNumber>
  <RetailTransaction TransactionStatus=""Tendered""><TransactionCount>1</TransactionCount>{0}
    <Total TotalType=""TransactionGrandAmount"">4.90</Total><Foodservice DestinationType=""EatIn"" /></RetailTransaction></Transaction>";

        /// <summary>
        /// {0} is the TypeCode, and the tests show that it decides the row: OpenFloat gives
        /// C|StartingFloat and Loan gives F|DrawerLoan, both for 100.00.
        /// </summary>
        const string Loan = @"<TenderLoan TypeCode=""{0}""><Totals><Amount>100.00</Amount><Reason Description=""Float"" /></Totals></TenderLoan>";

        public ArtsTests() { Directory.CreateDirectory(_dir); }

        public void Dispose() { Directory.Delete(_dir, true); }

        /// <summary>
        /// Concatenates the fragments in the given order into one POSLog document in the ARTS
        /// namespace. It declares the extension prefix that the service-type element uses and
        /// writes the document to a GUID-named file.
        /// </summary>
        string PosLog(params string[] transactions)
        {
            string path = Path.Combine(_dir, "ARTS_O" + Guid.NewGuid().ToString("N") + ".xml");
            File.WriteAllText(path, "<POSLog xmlns=\"http://www.nrf-arts.org/IXRetail/namespace/\" xmlns:Brinofen=\"MxExtensions\"><Batch><BatchID>B1</BatchID></Batch>"
                + string.Concat(transactions) + "</POSLog>");
            return path;
        }

        /// <summary>Reads the file and converts each transaction as the ARTS import does.</summary>
        static List<ARTSTransactionRecords> Convert(string file, string mappings = null)
        {
            var result = new List<ARTSTransactionRecords>();
            // The 5 passed here and set as EntityId is the value the tests expect in each row's
            // EntityID.
            foreach (var transaction in new TransactionsXML(file, 5).ProcessExport().Transaction)
            {
                // POSServiceTypeMapping stays null unless a test passes "Type=TEXT;..." pairs, and
                // GetTransactionRecords fills SalesList before the record set is returned.
                var records = new ARTSTransactionRecords(transaction) { EntityId = 5, POSServiceTypeMapping = mappings };
                records.GetTransactionRecords();
                result.Add(records);
            }
            return result;
        }

        static string[] Rows(ARTSTransactionRecords records)
        {
            // The fields are record type, subtype, PLU text, PLU id, count, amount to two
            // decimals, sequence, parent id and flag. A null ParentId formats as empty, which is
            // why header, tax and payment rows show "||".
            return records.SalesList.Select(r => string.Format("{0}|{1}|{2}|{3}|{4}|{5:0.00}|{6}|{7}|{8}", r.RecordType, r.RecordSubType, r.PLUCode,
                r.PLUCodeID, r.PollCount, r.PollAmount, r.SequenceNo, r.ParentId, r.Flag)).ToArray();
        }

        [Fact]
        public void PosLogFile_BecomesSalesMainRowsPerTransaction()
        {
            // Two transactions in one file give two record sets, in file order.
            var transactions = Convert(PosLog(string.Format(Sale, "Tendered", ""), string.Format(Float, string.Format(Loan, "OpenFloat"))));

            // The header carries the service type as PLU text, flag 3 and the 4.90 grand total.
            // The condiment row gets sequence 101 with parent 1, the item's sequence, and its text
            // becomes "No Onion" from Action="No". The discount is negated to -0.50 under parent
            // 1, while the tax and payment rows keep their line sequences 3 and 4.
            Assert.Equal(new[] {
                "H|Sales|EatIn|0|1|4.90|0||3",
                "I|Item|Burger|1234|1|5.00|1||0",
                "IM|ItemModifier|No Onion|77|1|0.00|101|1|0",
                "F|Discount|Promo|0|1|-0.50|2|1|0",
                "F|Tax|GST|0|0|0.40|3||0",
                "F|Payment|CASH|0|1|4.90|4||0" }, Rows(transactions[0]));
            var sale = transactions[0].SalesList[0];
            // RegisterID comes from WorkstationID, ClerkID from the operator's WorkerID,
            // TransactionID from SequenceNumber and POSTransactionID from ReceiptNumber. PollDate
            // is text in "yyyy-MM-dd HH:mm:ss" form, and BusinessDay comes from BusinessDayDate.
            Assert.Equal(new object[] { 5, 3, 7, "Jane", 1001L, 555L, "2024-05-06 12:30:15", new DateTime(2024, 5, 6) },
                new object[] { sale.EntityID, sale.RegisterID, sale.ClerkID, sale.ClerkName, sale.TransactionID, sale.POSTransactionID, sale.PollDate, sale.BusinessDay });
            // A tender-control transaction gets a header with an empty subtype and "Undefined"
            // text, followed by the float row. The clerk name comes from the operator inside
            // TenderControlTransaction.
            Assert.Equal(new[] { "H||Undefined|0|0|0.00|0||0", "C|StartingFloat|Float|0|0|100.00|0||0" }, Rows(transactions[1]));
            Assert.Equal("Bob", transactions[1].SalesList[1].ClerkName);
        }

        [Fact]
        public void PosServiceTypeText_IsMappedToTheHeaderFlag()
        {
            // The extension element goes in through placeholder {1}.
            string file = PosLog(string.Format(Sale, "Tendered", "<Brinofen:POSServiceType>CARRY OUT</Brinofen:POSServiceType>"));

            // The mapping is semicolon-separated Type=text pairs, and "CARRY OUT" matches TakeOut,
            // giving flag 0. When no pair matches, the flag stays 3, the same value the EatIn
            // destination gives in the first test.
            Assert.Equal(0, Convert(file, "TakeOut=CARRY OUT;EatIn=EAT IN")[0].SalesList[0].Flag);
            Assert.Equal(3, Convert(file, "PickUp=PICK UP")[0].SalesList[0].Flag);
        }

        [Fact]
        public void TransactionStatus_DecidesWhatIsWritten()
        {
            // A voided transaction writes no rows at all.
            Assert.Empty(Convert(PosLog(string.Format(Sale, "Voided", "")))[0].SalesList);

            // PostVoided is written as a refund: the discount count flips to -1, and a C|Refund
            // row for the 4.90 total is appended with sequence 5, one past the last line item.
            var refund = Convert(PosLog(string.Format(Sale, "PostVoided", "")))[0];
            Assert.Equal("F|Discount|Promo|0|-1|-0.50|2|1|0", Rows(refund)[3]);
            Assert.Equal("C|Refund|Refund|0|1|4.90|5||0", Rows(refund).Last());

            // Suspended is rejected with NotSupportedException rather than producing rows.
            Assert.Throws<NotSupportedException>(() => Convert(PosLog(string.Format(Sale, "Suspended", ""))));
        }

        [Fact]
        public void Tender_WithoutReasonCode_IsStillWritten()
        {
            // The tender here has no ReasonCode, yet its Payment row is still expected with the
            // 4.90 amount.
            var records = Convert(PosLog(string.Format(Lines,
                @"<LineItem><SequenceNumber>1</SequenceNumber><Tender TenderType=""Cash""><Amount>4.90</Amount></Tender></LineItem>")))[0];

            Assert.Equal(4.90m, records.SalesList.Single(r => r.RecordSubType == "Payment").PollAmount);
        }

        [Fact]
        public void Tender_FollowedByAnotherElement_WritesItsVoucherExcessOnce()
        {
            // A voucher tender with 0.10 unspent is followed by a Tax element in the same line
            // item. The surcharge for the unspent amount is expected once, straight after the
            // payment and before the tax.
            var records = Convert(PosLog(string.Format(Lines, @"<LineItem><SequenceNumber>1</SequenceNumber>
      <Tender TenderType=""Voucher""><Amount>4.90</Amount><ReasonCode>VOUCHER</ReasonCode>
        <Voucher><SerialNumber>V77</SerialNumber><UnspentAmount>0.10</UnspentAmount></Voucher></Tender>
      <Tax><Amount>0.40</Amount><Reason>GST</Reason></Tax></LineItem>")))[0];

            // Only type and subtype are compared, and the header is reduced to "H".
            Assert.Equal(new[] { "H", "F|Payment", "C|Surcharge", "F|Tax" },
                Rows(records).Select(r => r.Split('|')).Select(f => f[0] == "H" ? "H" : f[0] + "|" + f[1]).ToArray());
        }

        [Fact]
        public void ItemVoidedAfterSending_VoidsItsCondimentsToo()
        {
            // VoidFlag on the line item turns the condiment row into IV with its own 0.50 amount,
            // and its parent is expected as 0.
            var records = Convert(PosLog(string.Format(Lines, @"<LineItem VoidFlag=""true""><SequenceNumber>1</SequenceNumber><Sale>
      <POSIdentity><POSItemID>1234</POSItemID></POSIdentity><Description>Burger</Description><ExtendedAmount>5.00</ExtendedAmount><Quantity>1</Quantity>
      <Item><POSIdentity><POSItemID>77</POSItemID></POSIdentity><Description>Cheese</Description><ExtendedAmount>0.50</ExtendedAmount><Quantity>1</Quantity></Item>
    </Sale></LineItem>")))[0];

            Assert.Equal("IV|ItemModifier|Cheese|77|1|0.50|101|0|0", Rows(records).Single(r => r.Contains("Cheese")));
        }

        [Fact]
        public void ComboMember_WithAnIdThatIsNoNumber_GetsPluCodeIdZero()
        {
            // The member's POSItemID "F-1" does not parse as a number. The member row still
            // appears, with PLUCodeID 0, sequence 2 and parent 1.
            var records = Convert(PosLog(string.Format(Lines, @"<LineItem><SequenceNumber>1</SequenceNumber><Sale>
      <POSIdentity><POSItemID>1234</POSItemID></POSIdentity><Description>Meal</Description><ExtendedAmount>5.00</ExtendedAmount><Quantity>1</Quantity>
      <Combo><Member><SequenceNumber>2</SequenceNumber><Sale><POSIdentity><POSItemID>F-1</POSItemID></POSIdentity>
        <Description>Fries</Description><ExtendedAmount>0</ExtendedAmount><Quantity>1</Quantity></Sale></Member></Combo>
    </Sale></LineItem>")))[0];

            Assert.Equal("I|Combo|Fries|0|1|0.00|2|1|0", Rows(records).Single(r => r.Contains("Fries")));
        }

        [Fact]
        public void TenderControl_LoanTypesAndItsSingleElementRule()
        {
            // Index 1 skips the header row.
            Assert.Equal("F|DrawerLoan|Float|0|1|100.00|0||0", Rows(Convert(PosLog(string.Format(Float, string.Format(Loan, "Loan"))))[0])[1]);

            // Two control elements in one TenderControlTransaction throw a plain Exception whose
            // message names the single-element rule.
            var ex = Assert.Throws<Exception>(() => Convert(PosLog(string.Format(Float, string.Format(Loan, "Loan") + string.Format(Loan, "Loan")))));
            Assert.Contains("single control element", ex.Message);
        }

        [Fact]
        public void MalformedFile_IsRejectedAsAFileError()
        {
            string file = Path.Combine(_dir, "bad.xml");
            // Unclosed elements make the XML unreadable, and the parse failure surfaces as
            // ArtsFileProcessException.
            File.WriteAllText(file, "<POSLog><Transaction>");
            Assert.Throws<ArtsFileProcessException>(() => new TransactionsXML(file, 5).ProcessExport());
        }

        [Fact]
        public void UpdateParentId_PointsChildrenAtTheirParentsInsertedId()
        {
            var records = Convert(PosLog(string.Format(Sale, "Tendered", "")))[0].SalesList;
            // Assigns the ids an insert would return: row i gets 100+i, so the item row at index 1
            // gets 101.
            for (int i = 0; i < records.Count; i++) records[i].SalesMainID = 100 + i;

            // Each child's parent sequence is replaced by the SalesMainID of the row with that
            // sequence. The modifier and the discount, both under sequence 1, end up pointing at
            // 101, while rows without a parent stay null.
            records.UpdateParentId();

            Assert.Equal(new long?[] { null, null, 101, 101, null, null }, records.Select(r => r.ParentId).ToArray());
        }

        [Fact]
        public void TimePunchFile_BecomesATimeAndAttendanceRow_AndAClerkIdMustBeANumber()
        {
            string file = Path.Combine(_dir, "punches.xml");
            // The first worker is valid and has a name; the second has the non-numeric WorkerID
            // "x".
            File.WriteAllText(file, @"<TimePunches xmlns=""http://www.nrf-arts.org/IXRetail/namespace/""><OutletID>42</OutletID>
  <Worker><WorkerIdentification><WorkerID>12</WorkerID><Name><Name>Ann</Name></Name></WorkerIdentification>
    <TimePunch><PunchDateTime>2024-05-06T08:00:00</PunchDateTime><ReasonCode Name=""ClockIn"" /></TimePunch></Worker>
  <Worker><WorkerIdentification><WorkerID>x</WorkerID></WorkerIdentification>
    <TimePunch><PunchDateTime>2024-05-06T09:00:00</PunchDateTime><ReasonCode Name=""ClockIn"" /></TimePunch></Worker></TimePunches>");

            var punches = new ARTSTimeAndAttendanceXML(file).ProcessExport();
            // Converts a single worker into one time-and-attendance row for entity 5. The punch's
            // ReasonCode Name becomes the subtype, and PollDate uses the same text format as sales
            // rows.
            var row = ARTSTimeAndAttendanceRecords.GetTimeAndAttendanceRecord(punches.Worker[0], 5);

            Assert.Equal("T|ClockIn|12|Ann|2024-05-06 08:00:00", string.Join("|", row.RecordType, row.RecordSubType, row.ClerkID, row.ClerkName, row.PollDate));
            // The worker whose WorkerID is "x" throws a plain Exception, because ClerkID has to be
            // a number.
            Assert.Throws<Exception>(() => ARTSTimeAndAttendanceRecords.GetTimeAndAttendanceRecord(punches.Worker[1], 5));
        }

        [Fact]
        public void TimePunchFile_GivesEachWorkerItsOwnTransactionId()
        {
            // {0} is the worker id. All fifty punches carry the same time, so identical times must
            // still give distinct transaction ids.
            string worker = @"<Worker><WorkerIdentification><WorkerID>{0}</WorkerID></WorkerIdentification>
    <TimePunch><PunchDateTime>2024-05-06T08:00:00</PunchDateTime><ReasonCode Name=""ClockIn"" /></TimePunch></Worker>";
            string file = Path.Combine(_dir, "punches.xml");
            File.WriteAllText(file, @"<TimePunches xmlns=""http://www.nrf-arts.org/IXRetail/namespace/""><OutletID>42</OutletID>"
                + string.Concat(Enumerable.Range(1, 50).Select(id => string.Format(worker, id))) + "</TimePunches>");

            var ids = new ARTSTimeAndAttendanceXML(file).ProcessExport().Worker
                .Select(w => ARTSTimeAndAttendanceRecords.GetTimeAndAttendanceRecord(w, 5).TransactionID).ToList();

            // Fifty distinct ids show that no two workers share a TransactionID, even when they
            // are converted back to back.
            Assert.Equal(50, ids.Distinct().Count());
        }
    }
}
