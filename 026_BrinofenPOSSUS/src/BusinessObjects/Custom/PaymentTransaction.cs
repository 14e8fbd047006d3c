/*
 * Turns one PaymentItemRecord into an "F" record of subtype "Payment" under a header. Register,
 * flag and business day come from the header, while clerk, amount and time come from the payment.
 * The date is the header's date joined to the payment's own time, and the amount is divided by
 * 100.
 */
namespace Brinofen.POS.SUS.BusinessObjects.Custom
{
    internal class PaymentTransaction
    {
        public static BusinessObjects.SalesMain PaymentFTransaction(BusinessObjects.SalesMain header,
            string[] transItems, int entityId, PaymentItemRecord payment)
        {
            return new BusinessObjects.SalesMain
            {
                RecordType = "F",
                TransactionId = payment.type == "F" ? 101010 : payment.transactionId,
                RecordSubType = "Payment",
                EntityId = entityId,
                PosTransactionId = header.PosTransactionId,
                RegisterId = header.RegisterId,
                ClerkId = payment.serverID,
                ClerkName = payment.cashierName,
                PollDate = SalesMain.GetPaymentDateTime(header.PollDate, payment.transactionTime),
                PollCount = 1,
                PollAmount = SalesMain.ConvertCurrencyFormat(payment.amount),
                Flag = header.Flag,
                BusinessDay = header.BusinessDay,
                PluCode = GetPluCode(payment),
                Synced = 0                
            };
        }

        /// <summary>
        /// Maps the numeric payment type to a tender name, with 0 and unknown codes giving an empty
        /// string. Type "F" overrides the result, so a float with paymentType 100 yields "Float",
        /// not "Cash".
        /// </summary>
        private static string GetPluCode(PaymentItemRecord payment)
        {
            string pluCode = null;
            switch (payment.paymentType)
            {
                case 100: case 101: pluCode = "Cash"; break;
                case 103: pluCode = "Credit"; break;
                case 107: pluCode = "Voucher LSM"; break;
                case 105: pluCode = "Voucher"; break;
                case 106: pluCode = "Credit card Home Service"; break;
                case 104: pluCode = "Voucher K-BANK"; break;
                case 102: pluCode = "H&OT"; break;
                case 0: pluCode = ""; break;
                default: pluCode = ""; break;

            }
            if (payment.type == "F")
            {
                pluCode = "Float";
            }

            return pluCode;
        }

    }
}
