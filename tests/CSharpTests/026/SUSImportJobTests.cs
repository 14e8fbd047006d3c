/*
 * Runs the SUS import on a transaction file (day.416) and a payment file (pay.dat) built line by
 * line, then reads back what it wrote for that run's entity. Line builds '|'-separated rows from
 * index/value pairs, and Header and Item wrap it for the two common line kinds. Run drops both
 * files, runs one DataProcess pass and turns each row into a compact string. A row is marked child
 * when its ParentId is the SalesMainID of the row before it.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.IO;
using System.Linq;
using Brinofen.Configuration;
using Brinofen.POS.SUS;
using LiveLink.Tests.ServicesLiveLink;
using Xunit;

namespace LiveLink.Tests.SUSImportJob
{
    /// <summary>
    /// 026: the SUS import as the core runs it (SUSImportConfiguration.Import = new SUSPOS(); DataProcess(entity))
    /// on a payment file and a transaction file in its folder, into tbSalesMain through the SQL stand-in.
    /// </summary>
    public class SUSImportJobTests : IClassFixture<LiveLinkDatabase>, IDisposable
    {
        private readonly string _folder = Path.Combine(Path.GetTempPath(), "sus026_" + Guid.NewGuid().ToString("N")) + Path.DirectorySeparatorChar;
        /// <summary>
        /// Static, so it outlives xUnit's new instance per test. Each Run takes the next number,
        /// which gives every run its own rows in the shared database.
        /// </summary>
        private static int _entity = 30;

        public SUSImportJobTests()
        {
            Directory.CreateDirectory(_folder);
            SUSConfiguration.SUSFilePath = _folder;
            SUSConfiguration.SUSPaymentFilePath = _folder;
        }

        public void Dispose()
        {
            Directory.Delete(_folder, true);
        }

        /// <summary>A .416 line: 82 '|' fields, numbers 0 and texts empty unless given (index, value).</summary>
        private static string Line(params object[] fields)
        {
            var line = Enumerable.Repeat("0", 82).ToArray();
            line[3] = line[13] = line[71] = line[81] = "";
            // Values come in index/value pairs, overwriting the defaults of 0, or empty at indexes
            // 3, 13, 71 and 81.
            for (int i = 0; i < fields.Length; i += 2)
                line[(int)fields[i]] = fields[i + 1].ToString();
            return string.Join("|", line);
        }

        /// <summary>
        /// Puts the transaction id at index 2, the item count at 45 and the total in cents at 57.
        /// With 100 at index 49, every such header yields a Tax Payment row of 1.00.
        /// </summary>
        private static string Header(long id, int items, int cents) => Line(0, "P", 1, 2, 2, id, 8, 3, 42, "240315", 69, "143005", 45, items, 57, cents, 70, 5, 49, 100);

        private static string Item(string plu, int cents) => Line(0, "I", 1, cents, 3, plu, 4, 1, 5, "", 6, "");

        /// <summary>Drops the two files, runs the import, and gives the rows it wrote as RecordType|RecordSubType|PLUCode|PollAmount|TransactionID, "|child" where ParentId is the row before.</summary>
        private string[] Run(string transactions, string payments)
        {
            int entity = ++_entity;
            File.WriteAllText(Path.Combine(_folder, "day.416"), transactions);
            File.WriteAllText(Path.Combine(_folder, "pay.dat"), payments);
            var configuration = new SUSImportConfiguration();
            configuration.Import = new SUSPOS();
            configuration.Import.DataProcess(entity);

            var rows = new List<string>();
            using (var connection = new SqlConnection(MxAppSettings.ConnectionString))
            {
                connection.Open();
                var command = new SqlCommand("SELECT RecordType, RecordSubType, PLUCode, PollAmount, TransactionID, ParentId, SalesMainID FROM tbSalesMain WHERE EntityID = @entity ORDER BY SalesMainID", connection);
                command.Parameters.AddWithValue("@entity", entity);
                object previousId = null;
                using (var reader = command.ExecuteReader())
                    while (reader.Read())
                    {
                        // Amounts print with two decimals. previousId holds the last row's
                        // SalesMainID, so a discount written right after its item is marked child.
                        rows.Add(string.Format("{0}|{1}|{2}|{3:0.00}|{4}{5}", reader[0], reader[1], reader[2], reader[3], reader[4], Equals(reader[5], previousId) ? "|child" : ""));
                        previousId = reader[6];
                    }
            }
            return rows.ToArray();
        }

        [Fact]
        public void TransactionAndPaymentFiles_WriteHeaderTaxItemsDiscountAndPayment_AndAreArchived()
        {
            var rows = Run(string.Join("\r\n", Header(1001, 2, 1250), Item("BURGER", 900), Line(0, "I", 27, 50), Item("COLA", 350),
                                                   Header(1002, 1, 400), Item("FRIES", 400)),
                           "5|ann|Ann|C|100|1250|||||1001|143100\r\n5|ann|Ann|C|103|400|||||1002|143200");

            // Each transaction reads back as header, tax, payment, then items. The payment lines
            // carry codes 100 and 103, read back as Cash and Credit, and name 1001 and 1002 near
            // their end. The 50-cent discount line follows BURGER as its child.
            Assert.Equal(new[] {
                "H|||12.50|1001", "F|Tax|Tax Payment|1.00|1001", "F|Payment|Cash|12.50|1001", "I||BURGER|9.00|1001", "IV||Discount|0.50|1001|child", "I||COLA|3.50|1001",
                "H|||4.00|1002", "F|Tax|Tax Payment|1.00|1002", "F|Payment|Credit|4.00|1002", "I||FRIES|4.00|1002" }, rows);
            Assert.Empty(Directory.GetFiles(_folder));
            // Both files leave the folder. Only the total of 2 across Archive and ArchivePayments
            // is checked, not how they split.
            Assert.Equal(2, Directory.GetFiles(Path.Combine(_folder, "Archive"), "*", SearchOption.AllDirectories).Length
                          + Directory.GetFiles(Path.Combine(_folder, "ArchivePayments"), "*", SearchOption.AllDirectories).Length);
        }

        [Fact]
        public void DiscountLineBeforeTheFirstItemOfATransaction_BelongsToThatTransaction()
        {
            // The discount comes after header 6002 and before its first item, so it belongs to
            // 6002 rather than to 6001's last item.
            var rows = Run(string.Join("\r\n", Header(6001, 1, 900), Item("BURGER", 900), Header(6002, 1, 400), Line(0, "I", 27, 50), Item("COLA", 350)), "");

            Assert.Contains("IV||Discount|0.50|6002|child", rows);
        }

        [Fact]
        public void TransactionWithFewerItemsThanItsHeaderCounts_IsLeftOut()
        {
            // Header 2001 counts 3 items but has only one, so none of its rows are written. 2002
            // is complete and is written.
            var rows = Run(string.Join("\r\n", Header(2001, 3, 700), Item("BURGER", 700), Header(2002, 1, 200), Item("COLA", 200)), "");

            Assert.Equal(new[] { "H|||2.00|2002", "F|Tax|Tax Payment|1.00|2002", "I||COLA|2.00|2002" }, rows);
        }

        [Fact]
        public void ServiceChargeInCents_BecomesAnItemInUnits()
        {
            // Index 50 holds 200 and index 51 holds 20. Together, 220 cents become the 2.20
            // ServiceCharge item.
            var rows = Run(string.Join("\r\n", Line(0, "P", 1, 2, 2, 4001, 8, 3, 42, "240315", 69, "143005", 45, 1, 57, 620, 70, 5, 49, 320, 50, 200, 51, 20), Item("COLA", 400)), "");

            Assert.Contains("I||ServiceCharge|2.20|4001", rows);
        }

        [Fact]
        public void FreeWithOneColumnEmpty_CountsTheEmptyOneAsZero()
        {
            // Index 59 is empty and 60 holds 150, so Free is 0 + 150 cents = 1.50.
            var rows = Run(string.Join("\r\n", Line(0, "P", 1, 2, 2, 5001, 8, 3, 42, "240315", 69, "143005", 45, 1, 57, 400, 70, 5, 49, 100, 59, "", 60, 150), Item("COLA", 400)), "");

            Assert.Contains("F|Free|Free|1.50|5001", rows);
        }

        [Fact]
        public void PaymentFileWithTwoFLines_StillWritesTheTransactions()
        {
            // Two F lines with transaction id 0 in the payment file do not stop the transaction
            // file from being written.
            var rows = Run(string.Join("\r\n", Header(7001, 1, 400), Item("COLA", 400)), "5|ann|Ann|F|0|5000|||||0|080000\r\n6|bob|Bob|F|0|5000|||||0|080100");

            Assert.Contains("H|||4.00|7001", rows);
        }

        [Fact]
        public void UnreadableLine_SendsTheFileToErrors_AndWritesNothing()
        {
            // The second line's fields do not parse. Even the good header 3001 is not written, and
            // day.416 moves under Errors.
            var rows = Run(Header(3001, 1, 200) + "\r\nI|x|BAD", "");

            Assert.Empty(rows);
            Assert.Single(Directory.GetFiles(Path.Combine(_folder, "Errors"), "day*", SearchOption.AllDirectories));
        }
    }
}
