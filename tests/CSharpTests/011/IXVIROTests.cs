/*
 * Feeds IXVIRO data push files to the import one at a time and checks the rows it stores in
 * tbSalesMain. Run writes a file into the temporary source folder and calls ProcessData for entity
 * 7 straight away, so each file is handled before the next is written. Rows reads one order's
 * records back through SalesMainService by entity 7, the fixed business day, POS 2, order number
 * and version. Version 0 holds the order and version 1 the refund. Because entity and day are
 * shared, every case uses its own order numbers.
 */
using System;
using System.IO;
using System.Linq;
using Brinofen.POS.IXVIRO;
using Brinofen.Services.LiveLink;
using LiveLink.Tests.ServicesLiveLink;
using Xunit;

namespace LiveLink.Tests.IXVIROImport
{
    /// <summary>
    /// 011: files an IXVIRO POS pushes into the import's folder, run as CompositePOS runs the
    /// import (ProcessData), into tbSalesMain.
    /// </summary>
    public class IXVIROTests : IClassFixture<LiveLinkDatabase>, IDisposable
    {
        /// <summary>
        /// Matches the BusinessDate in every pushed file, so GetTransactionRecords finds the rows
        /// under this day.
        /// </summary>
        private static readonly DateTime Day = new DateTime(2024, 3, 5);
        private readonly string _folder = Path.Combine(Path.GetTempPath(), "ixviro011_" + Guid.NewGuid().ToString("N"));

        /// <summary>
        /// Builds an order with items 8.00 and 2.00, tax 1.00, and a 20.00 cash payment with 9.00
        /// change, started at 12:00:00, paid at 12:01:30 and bumped at 12:04:00.
        /// </summary>
        private static string Order(long orderNo, string amount) => $@"<IXVIRODataPush>
  <TypeOrder>Order</TypeOrder><POS>2</POS><OrderNo>{orderNo}</OrderNo><Amount>{amount}</Amount><TaxAmount>1.00</TaxAmount>
  <EmployeeClockin>15</EmployeeClockin><EmployeeName>Ann</EmployeeName><BusinessDate>2024-03-05</BusinessDate>
  <StartTime>2024-03-05 12:00:00</StartTime><PaidTime>2024-03-05 12:01:30</PaidTime><BumpTime>2024-03-05 12:04:00</BumpTime>
  <UniqueTransID>U{orderNo}</UniqueTransID><ServiceType>Eat In</ServiceType>
  <OrderDetails>
    <Item><OrderSeq>1</OrderSeq><OrderProd>BURGER</OrderProd><ProdPrice>8.00</ProdPrice><ProdTax>0.80</ProdTax><TotalPrice>8.00</TotalPrice><Quantity>1</Quantity><isCondiment>false</isCondiment></Item>
    <Item><OrderSeq>2</OrderSeq><OrderProd>COLA</OrderProd><ProdPrice>2.00</ProdPrice><ProdTax>0.20</ProdTax><TotalPrice>2.00</TotalPrice><Quantity>1</Quantity><isCondiment>false</isCondiment></Item>
  </OrderDetails>
  <DiscountDetails />
  <PaymentDetails><Payment><PaymentCode>CASH</PaymentCode><PaymentAmount>20.00</PaymentAmount><Change>9.00</Change></Payment></PaymentDetails>
</IXVIRODataPush>";

        public IXVIROTests()
        {
            Directory.CreateDirectory(_folder);
            // The import reads its folder from this static setting, so it is set before any file
            // is processed.
            IXVIROConfiguration.IXVIROSourceDirectory = _folder;
        }

        public void Dispose()
        {
            Directory.Delete(_folder, true);
        }

        private void Run(string name, string text)
        {
            File.WriteAllText(Path.Combine(_folder, name), text);
            // Runs the import for entity 7 over whatever is in the folder at this moment.
            new IXVIRO().ProcessData(7);
        }

        private static string[] Rows(long orderNo, int version)
        {
            // The "0.##" format drops trailing zeros, so 11.00 prints as "11" and -0.50 as "-0.5".
            return SalesMainService.GetTransactionRecords(7, Day, 2, orderNo, version).Select(r => r.RecordType + "/" + r.RecordSubType + "/" + r.PollAmount.ToString("0.##")).ToArray();
        }

        [Fact]
        public void Orders_AreStored_AndAMalformedOneGoesToError()
        {
            Run("o1.xml", Order(1001, "10.00"));
            Run("o2.xml", Order(1002, "10.00"));
            Run("o3.xml", Order(1003, "ten"));

            // The header 11 matches Amount 10.00 plus TaxAmount 1.00, and the change shows as a -9
            // payment. Tendered 90 is the seconds from 12:00:00 to 12:01:30. BumpTime 240 is the
            // seconds to 12:04:00.
            Assert.Equal(new[] { "H/Sales/11", "I/Item/8", "I/Item/2", "F/Tax/1", "F/Payment/20", "F/Payment/-9", "S/OrderStart/0", "S/Tendered/90", "S/BumpTime/240" }, Rows(1001, 0));
            Assert.Equal(9, Rows(1002, 0).Length);
            // The amount "ten" cannot be read, so nothing is stored for order 1003.
            Assert.Empty(Rows(1003, 0));
            Assert.Single(Directory.GetFiles(Path.Combine(_folder, "Error"), "o3.xml", SearchOption.AllDirectories));
        }

        [Theory]
        [InlineData("11.00", new[] { "H/Sales/-11", "I/Item/-8", "I/Item/-2", "F/Tax/-1", "F/Payment/-20", "F/Payment/9", "F/Refunds/11" })]
        [InlineData("4.00", new[] { "H/Sales/-4", "F/Refunds/4", "F/Tax/-0.5", "F/Payment/-4" })]
        public void Refund_OfTheWholeOrderMirrorsItsRows_AndOfAPartOnlyTheAmount(string amount, string[] expected)
        {
            // Each case uses its own order number, so the two refunds never meet the same order's
            // rows.
            long orderNo = amount == "4.00" ? 2002 : 2001;
            Run("order.xml", Order(orderNo, "10.00"));

            // The refund names the order and carries its own tax of 0.50 and a cash refund amount.
            Run("refund.xml", $@"<IXVIRODataPush><TypeOrder>Refund</TypeOrder><POS>2</POS><OrderNo>{orderNo}</OrderNo><TaxAmount>0.50</TaxAmount>
  <EmployeeClockin>16</EmployeeClockin><EmployeeName>Bob</EmployeeName><BusinessDate>2024-03-05</BusinessDate><RefundTime>2024-03-05 13:00:00</RefundTime>
  <RefundPayment><RefundCode>CASH</RefundCode><RefundAmount>{amount}</RefundAmount></RefundPayment></IXVIRODataPush>");

            // A refund of 11.00 equals the whole order and mirrors every order row with the sign
            // flipped, plus F/Refunds. A refund of 4.00 gives only the header, the refunded
            // amount, the refund's own tax and one payment.
            Assert.Equal(expected, Rows(orderNo, 1));
        }
    }
}
