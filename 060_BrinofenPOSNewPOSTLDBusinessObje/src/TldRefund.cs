/*
 * Builds the single control record that stands for a refund-type order. The record is labelled
 * from the order type and, for sales from an earlier day, carries the order's own start date and
 * time.
 */
using System;
using System.Collections.Generic;
using Brinofen.BusinessObjects.LiveLink;
using Brinofen.POS.Common;

namespace Brinofen.POS.NewPOSTLD.BusinessObjects
{
  public class TldRefund
  {
    public List<Sales> ToSalesMain(TldCheck checkInfo, Order order, string orderType, bool isPreviousDayTransaction)
    {
      var checkStatus = orderType;
      var orderSubType = orderType;
      var pos2TransId = string.Empty;
      var orderTimestamp = Sales.GetRecordType<FinancialRecordSubType>(FinancialRecordSubType.RefundForEvent);

      // For an earlier-day sale the sub-type gains a PreviousDay suffix, and the timestamp field
      // becomes startSaleDate and startSaleTime joined with no separator.
      if (isPreviousDayTransaction)
      {
        orderSubType = orderType + "PreviousDay";
        orderTimestamp = order.startSaleDate + order.startSaleTime;
      }

      // With this setting on, Overring and Refund orders get the RefundIfc status while keeping
      // their plain or PreviousDay sub-type.
      if (NewPOSTLDConfiguration.NewPOSTLDProcessRefundsIncludeOverring)
      {
        if (orderType == OrderType.Overring.ToString() || orderType == OrderType.Refund.ToString())
        {
          checkStatus = Sales.GetRecordType<FinancialRecordSubType>(FinancialRecordSubType.RefundIfc);
        }
      }

      var listSales = new List<Sales>()
            {
              new Sales(long.MinValue, Sales.GetRecordType<SalesRecordType>(SalesRecordType.ControlRecord), checkInfo.TransactionId,
               checkStatus, checkInfo.EntityId, checkInfo.RegisterId, checkInfo.PollDate,
                1, order.totalAmount, checkInfo.ClerkId, checkInfo.ClerkName, string.Empty, 0, 0,
                orderSubType, 1, /*self_change*/0, /*tax_exempt*/0,
                decimal.Zero, pos2TransId, DateTime.Now,
                orderTimestamp, checkInfo.POSTransactionId,checkInfo.TransactionVersion, string.Empty,
                int.MinValue,
                checkInfo.BusinessDay,
                null
                )
            };

      return listSales;
    }
  }
}
