/*
 * Builds order rows in memory with the columns the import's query returns, turns them into sales
 * records with SalesItemBuilder and writes them through SalesMainRepository. It then reads
 * tbSalesMain back by order id and version. Transaction appends a tax record and an update-time
 * record, both taken from the first row, after the per-row records. The reversal test loads the
 * stored latest version and persists its reversal as the next version. The fixture's database is
 * shared, so each test uses its own order ids.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using Brinofen.BusinessObjects.LiveLink;
using Brinofen.Common.Data;
using Brinofen.Configuration;
using Brinofen.POS.Common.Base.BusinessObjects;
using Brinofen.POS.HomeService;
using Brinofen.POS.HomeService.BusinessObjects;
using LiveLink.Tests.ServicesLiveLink;
using Xunit;

namespace LiveLink.Tests.HomeServiceImport
{
    /// <summary>
    /// 047: the rows HomeService builds from the call-centre database's order rows (the OLE DB read
    /// itself cannot run under Mono) and writes to tbSalesMain through its SalesMainRepository.
    /// </summary>
    public class HomeServiceRowsTests : IClassFixture<LiveLinkDatabase>
    {
        /// <summary>
        /// Stamped as LastUpdate on every row, milliseconds included.
        /// </summary>
        private static readonly DateTime Updated = new DateTime(2024, 3, 5, 19, 2, 3, 450);
        private readonly SalesItemBuilder _builder = new SalesItemBuilder(7, 20);
        private readonly SalesMainRepository _repository = new SalesMainRepository(MxAppSettings.ConnectionString);

        /// <summary>
        /// Rows in the shape of the import's union query (header 'H', items 'I', payment 'F').
        /// </summary>
        private static DataTable Order(long orderId, decimal price)
        {
            // Rows.Add takes values by position, so the column order here must match the argument
            // order in add below.
            var table = new DataTable();
            foreach (var column in new[] { "type", "Status", "SubType", "OrderType", "Customer_id", "User_Name", "Product_Code", "Product_Id" })
                table.Columns.Add(column, typeof(string));
            table.Columns.Add("Seq_No", typeof(int));
            table.Columns.Add("Unit", typeof(int));
            table.Columns.Add("User_Id", typeof(int));
            table.Columns.Add("store_order_ref", typeof(long));
            table.Columns.Add("Order_Id", typeof(long));
            foreach (var column in new[] { "Price", "discount", "Delivery_Price", "Price_exc_delivery" })
                table.Columns.Add(column, typeof(decimal));
            table.Columns.Add("date_order", typeof(DateTime));
            table.Columns.Add("LastUpdate", typeof(DateTime));
            // Every row shares status "C", customer, user, product id 55, user id 4, a store
            // reference of 9000 plus the order id, a delivery of 3 and the order's price excluding
            // delivery.
            Action<string, string, int, int, decimal, string> add = (type, subType, seq, unit, amount, code) =>
                table.Rows.Add(type, "C", subType, null, "CUST1", "Rider Bob", code, "55", seq, unit, 4, 9000 + orderId, orderId, amount, 0m, 3m, price, new DateTime(2024, 3, 5, 18, 30, 0), Updated);
            // Header and payment amounts are the price plus the 3 delivery, so 24 gives 27; the
            // item row has 2 units at half the price.
            add("H", null, 0, 0, price + 3m, "");
            add("I", "", 1, 2, price / 2, "PIZZA");
            add("F", "Payment", 0, 0, price + 3m, "1");
            return table;
        }

        private ISalesTransaction Transaction(DataTable order)
        {
            // Built as a list so the tax and update-time records can be appended.
            var records = order.Rows.Cast<DataRow>().Select(_builder.GetSalesItemRecord).ToList();
            records.Add(_builder.GetSalesTaxRecord(order.Rows[0]));
            records.Add(_builder.GetUpdatetimeRecord(order.Rows[0]));
            return new SalesTransaction(records);
        }

        private static List<string> Stored(long orderId, int version)
        {
            var rows = new List<string>();
            using (var connection = DataHelper.CreateDbConnection())
            {
                connection.Open();
                // Ordered by SalesMainID so rows come back in the order they were written.
                var command = DataHelper.CreateCommand("SELECT RecordType, RecordSubType, PollAmount FROM tbSalesMain WHERE POSTransactionID = @id AND TransactionVersion = @version ORDER BY SalesMainID", connection, CommandType.Text, null);
                command.Parameters.Add(DataHelper.CreateParameter("@id", SqlDbType.BigInt, orderId));
                command.Parameters.Add(DataHelper.CreateParameter("@version", SqlDbType.Int, version));
                using (var reader = command.ExecuteReader())
                    while (reader.Read())
                        rows.Add(reader[0] + "/" + reader[1] + "/" + Convert.ToDecimal(reader[2]).ToString("0.####"));
            }
            return rows;
        }

        [Fact]
        public void Orders_AreWrittenWithTheirTaxAndUpdateTime()
        {
            // PersistTransaction reports success as a bool.
            Assert.True(_repository.PersistTransaction(Transaction(Order(501, 24m))));
            Assert.True(_repository.PersistTransaction(Transaction(Order(502, 12m))));

            // The header row comes back as an item of 27 and the item as 12, followed by the
            // payment, a tax of 4 and an update-time control at 0.
            Assert.Equal(new[] { "I//27", "I//12", "F/Payment/27", "F/TaxOut/4", "C/UpdateTime/0" }, Stored(501, 0));
            Assert.Equal(5, Stored(502, 0).Count);
        }

        [Fact]
        public void ChangedOrder_IsReversed_BeforeItsNextVersion()
        {
            var order = Order(601, 24m);
            _repository.PersistTransaction(Transaction(order));
            // The header is built from the first row and used to look up the stored order.
            var header = _builder.GetSalesItemHeader(order.Rows[0]);

            var latest = _repository.LoadLatestTransaction(header);
            // Reversing the loaded version 0 and persisting the result writes version 1.
            Assert.True(_repository.PersistTransaction(new ReversedTransaction(latest)));

            Assert.Equal(0, latest.GetVersionNumber());
            // Version 1 holds every amount negated, with the update time still at 0.
            Assert.Equal(new[] { "I//-27", "I//-12", "F/Payment/-27", "F/TaxOut/-4", "C/UpdateTime/0" }, Stored(601, 1));
        }

        [Fact]
        public void DiscountRow_WithCentsInItsPrice_IsWrittenWithTheWholeAmount()
        {
            var order = Order(801, 10m);
            // OrderType "C" on the item row makes it a discount.
            order.Rows[1]["OrderType"] = "C";
            order.Rows[1]["Price"] = 2.75m;

            Assert.True(_repository.PersistTransaction(Transaction(order)));

            // The discount is the 2.75 price times the 2 units, negated: -5.5.
            Assert.Contains("F/Discount/-5.5", Stored(801, 0));
        }

        [Fact]
        public void RowOfAnUnknownType_IsRefused()
        {
            var order = Order(701, 10m);
            order.Rows[1]["type"] = "Q";

            // An unrecognised type makes the builder throw AmbiguousMatchException.
            Assert.Throws<System.Reflection.AmbiguousMatchException>(() => _builder.GetSalesItemRecord(order.Rows[1]));
        }
    }
}
