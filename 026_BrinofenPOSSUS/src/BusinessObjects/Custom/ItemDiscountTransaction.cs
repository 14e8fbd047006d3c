/*
 * Builds an "IV" discount record that shares its line item's identity, clerk, date, flag, tax
 * setting and business day, with the amount read from a raw column and divided by 100.
 */
using System;

namespace Brinofen.POS.SUS.BusinessObjects.Custom
{
    internal class ItemDiscountTransaction
    {
        /// <summary>
        /// Builds an "IV" discount line from its transaction's header. PosTransactionId takes the
        /// header's TransactionId, not its PosTransactionId.
        /// </summary>
        public static BusinessObjects.SalesMain AddItemDiscountTransaction(BusinessObjects.SalesMain LineItem, string[] transItems, int entityId, string discountType)
        {
            // RemoveInCompleteTransactions counts only "I" records, so these lines don't affect a
            // header's count check, but they are removed with the rest of a transaction that fails
            // it.
            return new BusinessObjects.SalesMain
            {
                RecordType = "IV",
                TransactionId = LineItem.TransactionId,
                PosTransactionId = LineItem.TransactionId,
                EntityId = entityId,
                RegisterId = LineItem.RegisterId,
                ClerkId = LineItem.ClerkId,
                ClerkName = LineItem.ClerkName,
                PollDate = LineItem.PollDate,
                PluCode = discountType,
                PluCodeId = 0,
                PollCount = 1,
                PollAmount = discountType=="Discount"?SalesMain.ConvertCurrencyFormat(Convert.ToDecimal(transItems[27]))
                                                     :SalesMain.ConvertCurrencyFormat(Convert.ToDecimal(transItems[28])),
                Flag = LineItem.Flag,
                ApplyTax = LineItem.ApplyTax,
                BusinessDay = LineItem.BusinessDay,
                Synced = 0
            };
        }
    }
}
