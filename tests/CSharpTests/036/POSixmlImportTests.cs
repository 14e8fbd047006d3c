/*
 * Feeds a POSixml sales export file to a POSixmlBase subclass that captures each batch it would
 * submit, then checks those batches and the status it returns. Run writes the document to a
 * per-instance temp file and calls ProcessExport with the status preset to Failure, and Dispose
 * deletes the file. The sample holds one store with one check and an end-of-day Control element.
 * The check has an item, an option, a deleted item, tax and one payment, and the facts alter it by
 * string replacement.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Xml.Serialization;
using Brinofen.Common.POSixml;
using Xunit;

namespace LiveLink.CSharpTests.POSixml
{
    public class POSixmlImportTests : IDisposable
    {
        /// <summary>
        /// The check totals 11 (item 10 plus tax 1), matching the CheckSum of 11.00 and the
        /// payment. DELETION 3 and tax index 1 point to the NAME_DEL and NAME_TAX entries at the
        /// end.
        /// </summary>
        private const string SampleExport = @"<?xml version=""1.0""?>
<Sales>
  <StoreData>
    <STORE>101</STORE>
    <Date>
      <Proc_Date>2024-03-05</Proc_Date>
      <Control CheckSum=""11.00"" CheckCount=""1"" EOD=""true"" EOD_DateTime=""2024-03-05T23:30:00"" AllDayCheckCount=""1"" />
      <Transact>
        <TRANS_NO>12</TRANS_NO>
        <Check>
          <CHECK_NO>345</CHECK_NO>
          <START_TIME>1435</START_TIME>
          <COSTCENTER>1</COSTCENTER>
          <SERVER_NO>5</SERVER_NO>
          <AMOUNT>11</AMOUNT>
          <TAX_TOTAL>1</TAX_TOTAL>
          <Mainitem>
            <SEQ_MAIN>1</SEQ_MAIN>
            <INV_NUMBER>1001</INV_NUMBER>
            <MULTIPLIER>1</MULTIPLIER>
            <REALPRICE>10</REALPRICE>
            <Options INV_NUMBER=""2001"" MULTIPLIER=""1"" />
          </Mainitem>
          <Mainitem>
            <SEQ_MAIN>2</SEQ_MAIN>
            <INV_NUMBER>1002</INV_NUMBER>
            <MULTIPLIER>1</MULTIPLIER>
            <DELETION>3</DELETION>
            <FULLPRICE>4</FULLPRICE>
          </Mainitem>
          <Taxes>
            <TAX_NO>0</TAX_NO>
            <TOTAL_TAX>1</TOTAL_TAX>
          </Taxes>
          <Payment>
            <CASHIER>5</CASHIER>
            <Payitem>
              <PAY_TYPE>1</PAY_TYPE>
              <AMOUNT>11</AMOUNT>
            </Payitem>
          </Payment>
        </Check>
      </Transact>
    </Date>
    <NAME_DEL INDEX=""3"" NAME=""Void"" CODE=""VD"" />
    <NAME_TAX INDEX=""1"" NAME=""Sales Tax"" CODE=""ST"" />
  </StoreData>
</Sales>";

        private readonly string _file = Path.Combine(Path.GetTempPath(), "posixml_" + Guid.NewGuid().ToString("N") + ".xml");

        public void Dispose()
        {
            File.Delete(_file);
        }

        /// <summary>
        /// Overrides the submit, entity lookup and logging hooks so that nothing leaves the test.
        /// Submitted batches are kept in order, Accept sets what Submit reports, and
        /// StoreWithoutEntity names the one store whose entity lookup fails.
        /// </summary>
        private sealed class CapturingImport : POSixmlBase
        {
            public readonly List<SalesMainList> Submitted = new List<SalesMainList>();
            public bool Accept = true;
            public string StoreWithoutEntity;

            public CapturingImport(string fileName) : base(fileName, 30, 31) { }

            protected override bool Submit(SalesMainList salesMainList)
            {
                Submitted.Add(salesMainList);
                return Accept;
            }

            protected override bool GetEntityID()
            {
                // EntityID is set to 7 even for the refused store; only the return value marks the
                // failure.
                EntityID = 7;
                return StoreNumber != StoreWithoutEntity;
            }

            protected override void LogError(string logMmessage)
            {
                // The message is kept in ErrorMsg instead of being written anywhere else.
                ErrorMsg = logMmessage;
            }
        }

        private CapturingImport Run(string document, bool accept, out POSixmlBase.StatusType status)
        {
            File.WriteAllText(_file, document);
            var import = new CapturingImport(_file) { Accept = accept };
            // Presetting Failure means Success can only come from ProcessExport itself. The
            // failing facts preset Success for the opposite reason.
            status = POSixmlBase.StatusType.Failure;
            import.ProcessExport(ref status);
            return import;
        }

        private static string[] Kinds(SalesMainList list)
        {
            return list.Select(s => s.RecordType + "/" + s.RecordSubType).ToArray();
        }

        [Fact]
        public void ExportBecomesOneTransactionAndTheEndOfDay()
        {
            POSixmlBase.StatusType status;
            var import = Run(SampleExport, true, out status);

            Assert.Equal(POSixmlBase.StatusType.Success, status);
            Assert.Equal(2, import.Submitted.Count);

            var check = import.Submitted[0];
            // The expected order is the header, item 1001, its option 2001, deleted item 1002
            // named from the deletion entry, the tax, and then the payment.
            Assert.Equal(new[] { "H/Sales", "I/Item", "IM/Item", "IV/VD>><<Void", "F/Tax", "F/Payment" }, Kinds(check));
            // 1200345 is TRANS_NO 12 × 100000 + CHECK_NO 345, and every row of the check carries
            // it.
            Assert.All(check, s => Assert.Equal(1200345L, s.TransactionID));
            // START_TIME 1435 becomes the time 14:35:00 on the processing date.
            Assert.Equal("2024-03-05 14:35:00", check[0].PollDate);
            Assert.Equal(7, check[0].EntityID);
            // The option's parent is 1, the SEQ_MAIN of the item it belongs to, and the deleted
            // item's amount is its FULLPRICE of 4.
            Assert.Equal(1L, check[2].ParentItemNumber);
            Assert.Equal(4m, check[3].PollAmount);
            Assert.Equal("Sales Tax", check[4].PLUCode);
            Assert.Equal(11m, check[5].PollAmount);

            var endOfDay = import.Submitted[1];
            // ChecksumSummary carries the Control element's CheckSum of 11.00.
            Assert.Equal(new[] { "H/DayClose", "C/DayClose", "VALIDATION/ChecksumSummary" }, Kinds(endOfDay));
            Assert.Equal(11m, endOfDay[2].PollAmount);
        }

        [Fact]
        public void RefundCheckIsSubtracted()
        {
            POSixmlBase.StatusType status;
            var import = Run(SampleExport.Replace("<TAX_TOTAL>1</TAX_TOTAL>", "<TAX_TOTAL>1</TAX_TOTAL><REFUND>true</REFUND>"), true, out status);

            var check = import.Submitted[0];
            // With REFUND true added after TAX_TOTAL, the payment of 11 is expected as -11.
            Assert.Equal(-11m, check.Single(s => s.RecordSubType == "Payment").PollAmount);
        }

        [Fact]
        public void LargeTransactionNumberKeepsItsCheckNumberInTheTransactionId()
        {
            POSixmlBase.StatusType status;
            var import = Run(SampleExport.Replace("<TRANS_NO>12</TRANS_NO>", "<TRANS_NO>30000</TRANS_NO>"), true, out status);

            // 30000 × 100000 + 345 = 3000000345, which exceeds Int32.MaxValue (2147483647), so the
            // id only fits in a long.
            Assert.All(import.Submitted[0], s => Assert.Equal(3000000345L, s.TransactionID));
        }

        [Fact]
        public void RefusedSubmitStopsTheExportBeforeTheEndOfDay()
        {
            POSixmlBase.StatusType status;
            var import = Run(SampleExport, false, out status);

            // Submit returning false gives QueueError and stops after the check, so the end-of-day
            // batch is never submitted.
            Assert.Equal(POSixmlBase.StatusType.QueueError, status);
            Assert.Single(import.Submitted);
        }

        [Fact]
        public void StoreWithoutEntityFailsTheExportThoughALaterStoreSucceeds()
        {
            POSixmlBase.StatusType status = POSixmlBase.StatusType.Success;
            // Adds a store 100 with no Date before store 101. Its entity lookup fails, yet both
            // batches of store 101 are still submitted before ProcessExport throws and leaves the
            // status at Failure.
            File.WriteAllText(_file, SampleExport.Replace("<Sales>", "<Sales><StoreData><STORE>100</STORE></StoreData>"));
            var import = new CapturingImport(_file) { StoreWithoutEntity = "100" };

            // Assert.Throws<Exception> requires exactly System.Exception, not a subclass.
            Assert.Throws<Exception>(() => import.ProcessExport(ref status));
            Assert.Equal(POSixmlBase.StatusType.Failure, status);
            Assert.Equal(2, import.Submitted.Count);
        }

        [Fact]
        public void TruncatedExportFailsWithoutSubmitting()
        {
            POSixmlBase.StatusType status = POSixmlBase.StatusType.Success;
            // Cutting the export to its first 200 characters ends it mid-document, so reading
            // fails before anything is submitted.
            File.WriteAllText(_file, SampleExport.Substring(0, 200));
            var import = new CapturingImport(_file);

            Assert.Throws<Exception>(() => import.ProcessExport(ref status));
            Assert.Equal(POSixmlBase.StatusType.Failure, status);
            Assert.Empty(import.Submitted);
        }

        [Fact]
        public void ExportWrittenBackReadsTheSame()
        {
            var serializer = new XmlSerializer(typeof(Sales));
            var sales = (Sales)serializer.Deserialize(new StringReader(SampleExport));

            var written = new StringWriter();
            serializer.Serialize(written, sales);
            var store = ((Sales)serializer.Deserialize(new StringReader(written.ToString()))).Items[0];

            Assert.Equal("101", store.STORE);
            Assert.Equal("ST", store.GetTaxType(1, null, null).CODE);
            // CHECK_NO is compared as the double 345d.
            Assert.Equal(345d, store.Date[0].Transact[0].Check[0].CHECK_NO);
        }
    }
}
