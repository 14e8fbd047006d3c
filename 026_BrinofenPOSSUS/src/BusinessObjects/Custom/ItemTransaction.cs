/*
 * Builds an "I" line-item record under a header, in one of two modes chosen by pluCode. With no
 * pluCode, the PLU code, count, amount and item tax come from the item's own columns. With a
 * pluCode, the line is a single untaxed entry whose amount is columns 50 and 51 added. Both kinds
 * count toward the header's PollCount check in SalesMain.RemoveInCompleteTransactions.
 */
using System;
using Brinofen.POS.SUS.BusinessObjects;

namespace Brinofen.POS.SUS.BusinessObjects.Custom
{
    internal class ItemTransaction
    {
        public static BusinessObjects.SalesMain AddItemTransaction(BusinessObjects.SalesMain header, string[] transItems, int entityId, string pluCode = null)
        {
            return new BusinessObjects.SalesMain
            {
                RecordType = "I",
                TransactionId = header.TransactionId,
                PosTransactionId = header.TransactionId,
                EntityId = entityId,
                RegisterId = header.RegisterId,
                ClerkId = header.ClerkId,
                ClerkName = header.ClerkName,
                PollDate = header.PollDate,
                PluCode = pluCode ?? transItems[3].Trim() + transItems[5].Trim() + transItems[6].Trim(),
                PluCodeId = 0,
                PollCount = pluCode != null ? 1 : string.IsNullOrEmpty(transItems[4]) ? 0 : int.Parse(transItems[4]),
                PollAmount = pluCode != null ? SalesMain.ConvertCurrencyFormat(ItemPollAmount(Convert.ToString(Convert.ToInt64(transItems[50]) + Convert.ToInt64(transItems[51])), "")) : SalesMain.ConvertCurrencyFormat(ItemPollAmount(transItems[1], transItems[7])),
                ItemTax = pluCode != null ? Decimal.Zero : SalesMain.ConvertCurrencyFormat(SalesMain.GetHeaderTaxAmount(transItems[29], transItems[30], transItems[31], transItems[32], transItems[33], transItems[34])),
                Flag = header.Flag,
                ApplyTax = pluCode != null ? 0 : header.ApplyTax,
                BusinessDay = header.BusinessDay,
                Synced = 0
            };
        }

        /// <summary>
        /// Parses the raw amount, with empty meaning zero, and halves it when the portion flag is
        /// "H"; e.g. "900" with "H" gives 450, which ConvertCurrencyFormat then turns into 4.50.
        /// </summary>
        private static decimal ItemPollAmount(string amount, string halfPortion)
        {
            var amt = string.IsNullOrEmpty(amount) ? decimal.Zero : decimal.Parse(amount);
            if (halfPortion == "H" && amt != decimal.Zero)
            {
                amt /= 2;
            }
            return amt;
        }
    }
}
