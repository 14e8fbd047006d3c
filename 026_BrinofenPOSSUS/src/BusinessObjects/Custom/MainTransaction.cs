/*
 * Builds the "H" header record of a transaction from one raw row of text columns, and the other
 * builders copy their shared fields from it. Its PollCount is the number of line items the caller
 * passes in, and SalesMain.RemoveInCompleteTransactions drops the whole transaction when the count
 * of "I" records differs. Date and business day come from a yyMMdd date column and an HHmmss time
 * column, and the local flag code is remapped to another numbering.
 */
using System;
using System.Text.RegularExpressions;

namespace Brinofen.POS.SUS.BusinessObjects.Custom
{
    internal class MainTransaction
    {
        public static BusinessObjects.SalesMain MainHTransaction(string[] transItems, int entityId, int noOfLineItems)
        {
            return new BusinessObjects.SalesMain
            {
                RecordType = "H",
                TransactionId = int.Parse(transItems[2].Trim()),
                EntityId = entityId,
                RegisterId = string.IsNullOrEmpty(transItems[1]) ? 0 : int.Parse(transItems[1]),
                PollDate = SalesMain.BuildDateTime(transItems[42], transItems[69]),
                PollCount = noOfLineItems,
                PollAmount = SalesMain.ConvertCurrencyFormat(Convert.ToInt32(transItems[57])),
                ClerkId = GetClerkId(transItems[70]),
                CustomerId = string.IsNullOrEmpty(transItems[3]) ? null : transItems[3],
                Flag = ConvertToEvneZoFlagType(transItems[8]),
                PosTransactionId = !string.IsNullOrEmpty(transItems[2]) ? (int?)int.Parse(transItems[2]) : null,
                ApplyTax = 1,
                BusinessDay = DateTime.Parse(SalesMain.BuildDateTime(transItems[42], transItems[69])),
                Synced = 0
            };
        }

        /// <summary>
        /// Blank or all-letter values give 0; otherwise the trimmed text must parse as an integer,
        /// e.g. " 42 " gives 42 and "MGR" gives 0.
        /// </summary>
        private static int GetClerkId(string clerkId)
        {
            if (string.IsNullOrEmpty(clerkId.Trim()))
            {
                return 0;
            }
            return Regex.IsMatch(clerkId.Trim(), "^[a-zA-Z]+$") ? 0 : int.Parse(clerkId.Trim());

        }

        /// <summary>
        /// Maps "1" to 4, "2" to 2, "3" to 0 and "4" to 1; any other text, including null, leaves
        /// 0.
        /// </summary>
        private static int ConvertToEvneZoFlagType(string localFlag)
        {
            var flag = 0;
            switch (localFlag)
            {
                case "1":
                    flag = 4;
                    break;
                case "2":
                    flag = 2;
                    break;
                case "3":
                    flag = 0;
                    break;
                case "4":
                    flag = 1;
                    break;
            }
            return flag;
        }
    }
}
