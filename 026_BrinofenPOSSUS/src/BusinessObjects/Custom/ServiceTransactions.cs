/*
 * Builds an "S" service record under a header, copying its identity, clerk, date, flag and
 * business day. ConvertPluCode turns a short status code into a readable label. GetPollAmount
 * keeps the parsed amount as it is, without the divide by 100 that the other builders apply
 * through ConvertCurrencyFormat.
 */
using System;
using Brinofen.POS.SUS.BusinessObjects;

namespace Brinofen.POS.SUS.BusinessObjects.Custom
{
    internal class ServiceTransactions
    {
        public static BusinessObjects.SalesMain AddServiceTransaction(BusinessObjects.SalesMain header, string[] transItems, int entityId, string recordSubType, string pluCode, string amount)
        {
            return new BusinessObjects.SalesMain
            {
                RecordType = "S",
                TransactionId = header.TransactionId,
                RecordSubType = recordSubType,
                EntityId = entityId,
                PosTransactionId = header.PosTransactionId,
                RegisterId = header.RegisterId,
                ClerkId = header.ClerkId,
                ClerkName = header.ClerkName,
                PollDate = header.PollDate,
                PollCount = 1,
                PollAmount = GetPollAmount(amount),
                Flag = header.Flag,
                BusinessDay = header.BusinessDay,
                PluCode = ConvertPluCode(pluCode),
                Synced = 0
            };
        }

        public static string ConvertPluCode(string pluCode)
        {
            // Matching uses the trimmed, lowercased code, so " O " and "o" both map. Unknown codes
            // return the original text untrimmed, and a null code throws at Trim.
            switch (pluCode.Trim().ToLower())
            {
                case "o":
                {
                    return "Order not cashed out";
                }
                case "0":
                {
                    return "Order not cashed out";
                }
                case "-o":
                {
                    return "Order not cashed out";
                }
                case "p":
                {
                    return "Cash out as POV Order";
                }
                case "c":
                {
                    return "Cash out as COV Order";
                }
                case "s":
                {
                    return "Cash out as same address";
                }
                case "n":
                {
                    return "Cash out Non-Delivery";
                }
                default:
                {
                    return pluCode;
                }
            }
            
        }

        public static decimal GetPollAmount(string amount)
        {
            // Empty text or an integer value of 0 gives zero. Because int.Parse runs first, the
            // text must be a whole number: "250" gives 250, while "2.5" throws.
            return string.IsNullOrEmpty(amount) || int.Parse(amount) == 0 ? Decimal.Zero : decimal.Parse(amount);
        }
    }
}
