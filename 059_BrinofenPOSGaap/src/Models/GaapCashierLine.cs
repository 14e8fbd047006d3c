/*
 * Holds one cashier event and derives a numeric transaction ID from its action, cashier, shift,
 * checkout and poll time.
 */
using System;

namespace Brinofen.POS.Gaap.Models
{
    public class GaapCashierLine
    {
        public CashierAction CashierAction { get; set; }
        public long TransactionId
        {
            get
            {
                // Open and close IDs come from the action, the cashier code padded to 3, the shift
                // and the checkout number. Shift and checkout pass through Gaap.Right. Skims and
                // end of day use the full poll time instead. For example, EndOfDay (4) and cashier
                // 12 give "4012" followed by fourteen yyyyMMddHHmmss digits.
                if (CashierAction == CashierAction.CashierOpen || CashierAction == CashierAction.CashierClose)
                    return long.Parse((((int)CashierAction).ToString() + (CashierCode.ToString().PadLeft(3, '0') + Gaap.Right(ShiftNumber.ToString().PadLeft(3, '0'), 5) + Gaap.Right(CheckoutNumber.ToString().PadLeft(3, '0'), 3))));
                else
                    return long.Parse(((int)CashierAction).ToString() + CashierCode.ToString().PadLeft(3, '0') + PollDate.Year.ToString().PadLeft(4, '0') + PollDate.Month.ToString().PadLeft(2, '0') + PollDate.Day.ToString().PadLeft(2, '0') + PollDate.Hour.ToString().PadLeft(2, '0') + PollDate.Minute.ToString().PadLeft(2, '0') + PollDate.Second.ToString().PadLeft(2, '0'));
            }
        }
        public int CashierCode { get; set; }
        public string CashierName { get; set; }
        public int CashupNumber { get; set; }
        public int RegisterNumber { get; set; }
        public DateTime PollDate { get; set; }
        public DateTime EndTime { get; set; }
        public decimal TransactionAmount { get; set; }
        public int EntityId { get; set; }
        public int Node { get; set; }
        public int ShiftNumber { get; set; }
        public DateTime BusinessDay { get; set; }
        public int FirstTransaction { get; set; }
        public int LastTransaction { get; set; }
        public int TransactionNumber { get; set; }
        public string Finalized { get; set; }
        /// <summary>
        /// Only an exact "T" counts, so null or lowercase reads as not finalized.
        /// </summary>
        public bool IsFinalized { get { return Finalized == "T"; } }
        public int CheckoutNumber { get; set; }
        public long ShiftAndCheckoutNumber { get; set; }
    }
}
