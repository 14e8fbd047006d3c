/*
 * Carries one payment entry that PaymentTransaction turns into a payment record.
 */
namespace Brinofen.POS.SUS.BusinessObjects.Custom
{
    public class PaymentItemRecord
    {
        public int serverID { get; set; }
        public string login { get; set; }
        public string cashierName { get; set; }
        public string type { get; set; }
        public int paymentType { get; set; }
        public decimal amount { get; set; }
        public int transactionId { get; set; }
        /// <summary>
        /// Read as HHmmss text by SalesMain.GetPaymentDateTime.
        /// </summary>
        public string transactionTime { get; set; }
    }
}
