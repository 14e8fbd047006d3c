/*
 * Builds an "F" finance record for one transaction. Its identity, clerk, date, flag and business
 * day are copied from a header record that must already exist, and only the amount is read from
 * the raw column array. GetPollAmount picks the columns that hold the amount according to pluCode.
 * MainFTransaction then turns that raw value into currency with SalesMain.ConvertCurrencyFormat,
 * which divides by 100.
 */
using System;

namespace Brinofen.POS.SUS.BusinessObjects.Custom
{
    internal class FinanceTransaction
    {
        public static BusinessObjects.SalesMain MainFTransaction(BusinessObjects.SalesMain header,
            string[] transItems, int entityId, string recordSubType, string pluCode)
        {
            return new BusinessObjects.SalesMain
            {
                RecordType = "F",
                TransactionId = header.TransactionId,
                RecordSubType = recordSubType,
                EntityId = entityId,
                PosTransactionId = header.PosTransactionId,
                RegisterId = header.RegisterId,
                ClerkId = header.ClerkId,
                ClerkName = header.ClerkName,
                PollDate = header.PollDate,
                PollCount = 1,
                PollAmount = SalesMain.ConvertCurrencyFormat(GetPollAmount(transItems, pluCode)),
                Flag = header.Flag,
                BusinessDay = header.BusinessDay,
                PluCode = pluCode,
                Synced = 0
            };
        }

        /// <summary>
        /// Returns the amount in raw hundredths, before the divide by 100; any pluCode not listed
        /// gives zero.
        /// </summary>
        private static decimal GetPollAmount(string[] transItems, string pluCode)
        {
            switch (pluCode)
            {
                case "Surprise Promo":
                    // An empty column 56 falls through to the final return of zero instead of
                    // being parsed.
                    if (!string.IsNullOrEmpty(transItems[56]))
                    {
                        return Convert.ToDecimal(transItems[56]);
                    }
                    break;
                case "Tax Payment":
                    // Column 49 minus the sum of columns 50 and 53, each "-1" counting as 0; e.g.
                    // "700", "-1", "200" gives 500.
                    return SalesMain.GetHeaderTaxAmount(transItems[49], transItems[50], transItems[53]);
                case "Discount":
                    return string.IsNullOrEmpty(transItems[58]) ? decimal.Zero : Convert.ToDecimal(transItems[58]);
                case "Free":
                    // If either column is non-empty, both columns are added, an empty one counting as zero.
                    if (!string.IsNullOrEmpty(transItems[59]) || !string.IsNullOrEmpty(transItems[60]))
                    {
                        return (string.IsNullOrEmpty(transItems[59]) ? decimal.Zero : Convert.ToDecimal(transItems[59]))
                            + (string.IsNullOrEmpty(transItems[60]) ? decimal.Zero : Convert.ToDecimal(transItems[60]));
                    }
                    break;
                case "ServiceCharge":
                    return Convert.ToDecimal(transItems[50]);
                case "ServiceChargeTax":
                    return Convert.ToDecimal(transItems[51]);
                default:
                    return decimal.Zero;
            }
            return decimal.Zero;
        }
    }
}
