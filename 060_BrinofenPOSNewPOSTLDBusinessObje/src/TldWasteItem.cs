/*
 * Turns one waste order into sales rows: a single transaction header row, then one item row for
 * each item or nested child item with a positive quantity. The constructor fixes the store,
 * register, clerk, service type and a formatted poll time for every row. ToSalesMain parses the
 * transaction id from the order key into a field before calling ProcessWasteItems, which reads
 * that field, so the parse has to run first.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using Brinofen.BusinessObjects.LiveLink;

namespace Brinofen.POS.NewPOSTLD.BusinessObjects
{
    public class TldWasteItem
    {
        private int _entityId;

        private DateTime _businessday;

        private int _registerId;

        private int _clerkId;

        private string _clerkName;

        private SalesServiceType _salesServiceType;

        private long _transactionId;

        private string _pollDate;

        public TldWasteItem(int entityId, DateTime businessDay, int registerId, int clerkId, string clerkName, SalesServiceType serviceType, string pollDate)
        {
            _entityId = entityId;
            _businessday = businessDay;
            _registerId = registerId;
            _clerkId = clerkId;
            _clerkName = clerkName;
            _salesServiceType = serviceType;
            // Only the first 14 characters are parsed, and they must follow yyyyMMddHHmmss. Any
            // extra trailing characters are dropped, and a shorter string makes Substring throw.
            // The stored value is reformatted as "yyyy-MM-dd HH:mm:ss".
            _pollDate = DateTime.ParseExact(pollDate.Substring(0, 14), "yyyyMMddHHmmss", CultureInfo.InvariantCulture).ToString("yyyy-MM-dd HH:mm:ss");
        }


        public List<Sales> ToSalesMain(Order order, string podServiceType)
        {

            List<Sales> returnSale = new List<Sales>();

            // The id is the segment after the first colon, so "a:1234" gives 1234 and "a:12:7"
            // gives 12. A key with no colon throws an index error here rather than the message
            // below.
            if (!Int64.TryParse(order.key.Split(':')[1],out _transactionId))
                throw new Exception("Invalid Order Key : key is not a number");


            // The header row carries zero quantity and zero amount, and its service type is stored
            // as the enum's integer value.
            returnSale.Add(new Sales(
                      Int64.MinValue,
                      Sales.GetRecordType(SalesRecordType.Transaction),
                      _transactionId,
                      "Waste",
                      _entityId,
                      _registerId,
                      _pollDate,
                      default(Double),
                      default(Decimal),
                      _clerkId,
                      _clerkName,
                      string.Empty,
                      default(Int32),
                      default(Int64),
                      string.Empty,
                      default(Int32),
                      (Int32)_salesServiceType,
                      default(Int32),
                      default(Decimal),
                      string.Empty,
                      DateTime.Now,
                      "Waste",
                      _transactionId,
                      default(Int32),
                      string.Empty,
                      Int64.MinValue,
                      _businessday,
                      null
                      ));

            returnSale.AddRange(ProcessWasteItems(order.Item));
            
            return returnSale;
        }

        /// <summary>
        /// Rows use the _transactionId that ToSalesMain set, so calling this method alone would
        /// give rows an id of 0.
        /// </summary>
        private List<Sales> ProcessWasteItems(Item[] item)
        {
            List<Sales> returnSale = new List<Sales>();
            List<Item> totalItems = new List<Item>();

            Int32 lineNumber = 0;

            // Each top-level item is added before all of its child-level items, so a parent always
            // gets a lower line number than its children.
            foreach (Item eventItem in item)
            {
                totalItems.Add(eventItem);
                totalItems.AddRange(eventItem.GetAllChildLevelItems());
                
            }

            foreach (Item posItem in totalItems)
            {

                Double qty = Convert.ToDouble(posItem.qty);

                // Items with zero or negative quantity are skipped and use no line number. For
                // quantities 2, 0 and 1, the rows are numbered 1 and 2.
                if (qty > 0d)
                {

                    // Convert.ToInt64 throws if an item code is not numeric, which stops the whole
                    // order.
                    returnSale.Add(new Sales(
                          Int64.MinValue,
                          Sales.GetRecordType(SalesRecordType.Item),
                          _transactionId,
                          Sales.GetRecordType(FinancialRecordSubType.Waste),
                          _entityId,
                          _registerId,
                          _pollDate,
                          qty,
                          default(Decimal),
                          _clerkId,
                          _clerkName,
                          string.Empty,
                          default(Int32),
                          Convert.ToInt64(posItem.code),
                          posItem.type.ToString(),
                          ++lineNumber,
                          default(Int32),
                          default(Int32),
                          default(Decimal),
                          string.Empty,
                          DateTime.Now,
                          string.Empty,
                          _transactionId,
                          default(Int32),
                          string.Empty,
                          Int64.MinValue,
                          _businessday,
                          null
                          ));
                }
            }           
            return returnSale;
        }

      
    }
}
