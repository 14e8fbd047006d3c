/*
 * Runs the transaction-log import end to end. Each test writes an XML log into a temp folder owned
 * by the test instance, calls ProcessExportXmlFiles for an entity ID, and reads back that entity's
 * tbSalesMain rows as pipe-joined strings. The import settings are static, so a test that changes
 * one resets it in a finally block. The database comes from the class fixture and keeps rows
 * between tests, and a fresh entity ID for each run keeps one run's rows apart from another's.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Globalization;
using System.IO;
using System.Threading;
using Brinofen.Configuration;
using Brinofen.POS.Common;
using Brinofen.POS.NewPOSTLD;
using LiveLink.Tests.ServicesLiveLink;
using Xunit;

namespace LiveLink.Tests.NewPOSTLDImportJob
{
    /// <summary>
    /// 060: the NewPOS TLD import as the core runs it (NewPOSTLDImportConfiguration.Import = new NewPOSTLD();
    /// ProcessExportXmlFiles(entity)) on transaction-log files in its folder, into tbSalesMain through the SQL stand-in.
    /// </summary>
    public class NewPOSTLDImportJobTests : IClassFixture<LiveLinkDatabase>, IDisposable
    {
        /// <summary>
        /// Shared by every test instance and raised by each Run that is not given an ID, so the
        /// first such run uses 601 and no ID repeats within the process.
        /// </summary>
        private static int _entity = 600;
        /// <summary>
        /// Unique per test instance and ending in a directory separator, the form in which it is
        /// handed to NewPOSTLDXMLFilePath.
        /// </summary>
        private readonly string _folder = Path.Combine(Path.GetTempPath(), "tld060_" + Guid.NewGuid().ToString("N")) + Path.DirectorySeparatorChar;

        /// <summary>
        /// One business day on two registers: POS0002 opens the day, signs a cashier in, sells a
        /// paid eat-in order (key 101) and a voided take-out order (key 102), then signs out.
        /// POS0030 only opens the day. Register POS0030's day open should produce no rows.
        /// </summary>
        private const string Log = @"<TLD logVersion=""1"" storeId=""101"" businessDate=""20240305"">
 <Node id=""POS0002"" nodeStatus=""Open"">
  <Event Type=""TRX_DayOpen"" Time=""20240305070000""><TRX_DayOpen/></Event>
  <Event Type=""TRX_OperLogin"" Time=""20240305080000""><TRX_OperLogin><CrewID>7</CrewID><CrewName>Ann</CrewName></TRX_OperLogin></Event>
  <Event Type=""TRX_Sale"" Time=""20240305120000""><TRX_Sale status=""Paid"" POD=""Front Counter"">
   <Order key=""POS0002:101"" saleType=""EatIn"" totalAmount=""5.50"" totalTax=""0.50"" startSaleDate=""20240305"" startSaleTime=""115900"" endSaleDate=""20240305"" endSaleTime=""120000"">
    <Item code=""100"" type=""PRODUCT"" qty=""1"" BPPrice=""5.00"" BPTax=""0.50"" BDPrice=""5.00"" BDTax=""0.50"" totalPrice=""5.00"" totalTax=""0.50"" description=""Burger""/>
    <Tenders><Tender><TenderId>1</TenderId><TenderKind>0</TenderKind><TenderName>Cash</TenderName><TenderQuantity>1</TenderQuantity><FaceValue>5.50</FaceValue><TenderAmount>5.50</TenderAmount><DiscountDescription/></Tender></Tenders>
   </Order></TRX_Sale></Event>
  <Event Type=""TRX_Sale"" Time=""20240305121000""><TRX_Sale status=""Voided"" POD=""Drive Thru"">
   <Order key=""POS0002:102"" saleType=""TakeOut"" totalAmount=""2.00"" totalTax=""0.20"" startSaleDate=""20240305"" startSaleTime=""120900"">
    <Item code=""200"" type=""PRODUCT"" qty=""1"" BPPrice=""2.00"" BPTax=""0.20"" BDPrice=""2.00"" BDTax=""0.20"" totalPrice=""2.00"" totalTax=""0.20"" description=""Cola""/>
   </Order></TRX_Sale></Event>
  <Event Type=""TRX_OperLogout"" Time=""20240305150000""><TRX_OperLogout><CrewID>7</CrewID><CrewName>Ann</CrewName></TRX_OperLogout></Event>
 </Node>
 <Node id=""POS0030"" nodeStatus=""Open"">
  <Event Type=""TRX_DayOpen"" Time=""20240305070500""><TRX_DayOpen/></Event>
 </Node>
</TLD>#END#";

        /// <summary>
        /// With the delay at 0 the import does not wait between transactions. With compression off,
        /// archived logs stay as .xml files, which the Archive assertions look for with "a*.xml".
        /// </summary>
        public NewPOSTLDImportJobTests()
        {
            Directory.CreateDirectory(_folder);
            NewPOSTLDConfiguration.NewPOSTLDXMLFilePath = _folder;
            NewPOSTLDConfiguration.NewPOSTLDTransactionProcessDelay = 0;
            NewPOSTLDConfiguration.NewPOSTLDCompressArchive = false;
        }

        public void Dispose()
        {
            // The recursive delete also removes the Archive and Error subfolders that the import
            // creates under the folder.
            Directory.Delete(_folder, true);
        }

        /// <summary>Drops the file, runs the import for a new entity and gives the rows it wrote.</summary>
        private List<string> Run(string name, string text, bool useXPath = false, int entityId = 0)
        {
            // An entity ID of 0 means "take the next one". SameLogAgain passes its own ID so that
            // both of its runs hit the same entity.
            entityId = entityId == 0 ? ++_entity : entityId;
            // Set on every run, because the static flag would otherwise carry over from an earlier
            // XPath run into a serializer run.
            NewPOSTLDConfiguration.NewPOSTLDUseXPath = useXPath;
            File.WriteAllText(Path.Combine(_folder, name), text);
            var configuration = new NewPOSTLDImportConfiguration();
            configuration.Import = new NewPOSTLD();
            configuration.Import.ProcessExportXmlFiles(entityId);

            var rows = new List<string>();
            using (var connection = new SqlConnection(MxAppSettings.ConnectionString))
            {
                connection.Open();
                // Rows come back in SalesMainID order, and the positional assertions (GetRange,
                // last row) depend on that order.
                var command = new SqlCommand("SELECT RecordType, RecordSubType, PLUCode, PollCount, PollAmount, TransactionID, ClerkName, Flag FROM tbSalesMain WHERE EntityID = @entity ORDER BY SalesMainID", connection);
                command.Parameters.AddWithValue("@entity", entityId);
                using (var reader = command.ExecuteReader())
                    while (reader.Read())
                        rows.Add(string.Format(CultureInfo.InvariantCulture, "{0}|{1}|{2}|{3}|{4:0.00}|{5}|{6}|{7}", reader[0], reader[1], reader[2], reader[3], reader[4], reader[5], reader[6], reader[7]));
            }
            return rows;
        }

        [Fact]
        public void TransactionLog_WritesCashierSaleAndVoidedOrder_ButNoDayOpenOfAnIgnoredRegister_AndIsArchived()
        {
            var rows = Run("a.xml", Log);

            // The first three rows are the day open of POS0002, written once as a Transaction row
            // and once as a C row, followed by the sign-on. Row index 3 is not checked.
            Assert.Equal(new[] { "Transaction|DayOpeningRecord||0|0.00|3002240305070000||0", "C|DayOpeningRecord||0|0.00|3002240305070000||0",
                "C|SIGN_ON||0|0.00|1002240305080000|Ann|0" }, rows.GetRange(0, 3));
            // the paid sale, flagged EatIn (3) through NewPOSTLDServiceTypeMappings, and the voided one, negated
            Assert.Equal(new[] { "Main|Sales|FrontCounter|1|5.50|101|Ann|3", "I||PRODUCT|1|5.00|101|Ann|0", "F|Tend|Cash|1|5.50|101|Ann|0" }, rows.GetRange(4, 3));
            // The voided order's Main row has a count of 0 and its amount negated (2.00 becomes
            // -2.00). Its C VoidedOrder row keeps the positive amount and a count of 1.
            Assert.Contains("Main|Sales|DriveThru|0|-2.00|102|Ann|0", rows);
            Assert.Contains("C|VoidedOrder|VoidedOrder|1|2.00|102|Ann|0", rows);
            Assert.Equal("NON_FINANCIAL|SIGN_OFF||0|0.00|2002240305150000|Ann|0", rows[rows.Count - 1]);
            // AllDirectories is used because the archived copy may sit in a subfolder below
            // Archive.
            Assert.Single(Directory.GetFiles(Path.Combine(_folder, "Archive"), "a*.xml", SearchOption.AllDirectories));
        }

        [Fact]
        public void XPathReader_GivesTheRowsOfTheSerializer()
        {
            // The rows carry no entity ID, so two runs on different entities can be compared as
            // whole lists. A second file name is used because a.xml has already been moved to the
            // archive.
            Assert.Equal(Run("a.xml", Log), Run("b.xml", Log, true));
        }

        [Fact]
        public void SameLogAgain_WritesNothingNew()
        {
            int entityId = ++_entity;
            int count = Run("a.xml", Log, false, entityId).Count;

            // An equal count means the second import of the identical log added no rows for the
            // entity.
            Assert.Equal(count, Run("b.xml", Log, false, entityId).Count);
        }

        [Fact]
        public void XPathReader_OnACommaDecimalMachine_ReadsTheDotDecimalsOfTheLog()
        {
            // The baseline comes from the serializer under the machine culture. Only the XPath run
            // happens under de-DE, whose decimal separator is a comma.
            var rows = Run("a.xml", Log);
            CultureInfo culture = Thread.CurrentThread.CurrentCulture;
            Thread.CurrentThread.CurrentCulture = new CultureInfo("de-DE");
            try
            {
                Assert.Equal(rows, Run("b.xml", Log, true));
            }
            finally
            {
                // Restored even if the assertion throws, since the thread culture would otherwise
                // leak into later tests on the same thread.
                Thread.CurrentThread.CurrentCulture = culture;
            }
        }

        [Fact]
        public void ShrinkAndRead_WithNoEventsToShrink_KeepsEveryEvent()
        {
            NewPOSTLDConfiguration.NewPOSTLDShrinkAndRead = true;
            // An empty list means there is nothing to shrink, so the XPath run must match the
            // unshrunk serializer run.
            NewPOSTLDConfiguration.NewPOSTLDEventXPathsToShrink = "";
            try
            {
                Assert.Equal(Run("a.xml", Log), Run("b.xml", Log, true));
            }
            finally
            {
                NewPOSTLDConfiguration.NewPOSTLDShrinkAndRead = false;
            }
        }

        [Fact]
        public void OrderReduction_BooksTheAfterTotalPartWithItsOwnQuantityAndAmount()
        {
            // Only the paid order has a Tenders element, so the Reduction lands in order 101
            // alone. Its parts add up: Qty 3 = 1 after + 2 before, and Amount 6.00 = 2.00 after +
            // 4.00 before.
            string log = Log.Replace("<Tenders>", "<Reduction><Qty>3</Qty><AfterTotal>1</AfterTotal><BeforeTotal>2</BeforeTotal><Amount>6.00</Amount><AmountAfterTotal>2.00</AmountAfterTotal><AmountBeforeTotal>4.00</AmountBeforeTotal></Reduction><Tenders>");
            var rows = Run("a.xml", log);

            Assert.Contains("F|OrderRecallBefore||2|4.00|101|Ann|0", rows);
            Assert.Contains("F|OrderRecallAfter||1|2.00|101|Ann|0", rows);
            // The reduction must also read the same through both readers.
            Assert.Equal(rows, Run("b.xml", log, true));
        }

        [Fact]
        public void ControlMappingInThePercentForm_AddsTheControlRow()
        {
            // The pattern ^100$ matches only the Burger item code. The expected row carries PLU
            // 99999, the item's description, an amount of 2.00 and the sale's flag 3.
            NewPOSTLDConfiguration.NewPOSTLDAddControlForSalesItem = @"^100$:%2:99999";
            try
            {
                Assert.Contains("Characteristics|99999|Burger|1|2.00|101|Ann|3", Run("a.xml", Log));
            }
            finally
            {
                NewPOSTLDConfiguration.NewPOSTLDAddControlForSalesItem = "";
            }
        }

        [Fact]
        public void MalformedLog_GoesToError_AndWritesNothing()
        {
            // The log is cut off with no closing tags, so it cannot be parsed.
            Assert.Empty(Run("bad.xml", "<TLD businessDate=\"20240305\"><Node id=\"POS0002\">"));
            Assert.Single(Directory.GetFiles(Path.Combine(_folder, "Error"), "bad*.xml", SearchOption.AllDirectories));
        }

        [Fact]
        public void OctopusTopupMapping_OtherPaymentOfAnotherTender_DoesNotStopTheLog()
        {
            // Inserts an other-payments register transfer for tender 1 just before the logout
            // event.
            string log = Log.Replace(@"  <Event Type=""TRX_OperLogout""", @"  <Event Type=""TRX_RegTransfer"" Time=""20240305130000""><TRX_RegTransfer OperType=""OTHER_PAYMENTS"" TransferType=""NONE"" TenderID=""1"" TenderName=""Coupon"" FaceValue=""3.00"" Amount=""3.00""/></Event>
  <Event Type=""TRX_OperLogout""");
            LiveLinkConfiguration.NewPOSOtherPaymentMapping = "OctopusTopup";
            try
            {
                var rows = Run("a.xml", log);

                // A sign-off as the last row shows the import went on past the transfer to the
                // logout. The archived file, rather than one in Error, shows the log did not fail.
                Assert.Equal("NON_FINANCIAL|SIGN_OFF||0|0.00|2002240305150000|Ann|0", rows[rows.Count - 1]);
                Assert.Single(Directory.GetFiles(Path.Combine(_folder, "Archive"), "a*.xml", SearchOption.AllDirectories));
            }
            finally
            {
                LiveLinkConfiguration.NewPOSOtherPaymentMapping = "";
            }
        }
    }
}
