/*
 * Builds sales-main rows for a cashier event on a register: sign-on, sign-off or automatic
 * sign-off. The constructor derives a transaction ID from the event, the register and the poll
 * date, and maps the event to a control record subtype. ToSalesMain then parses the stored poll
 * date and returns two rows, a Control row and a NON_FINANCIAL row. Both rows share that ID,
 * subtype, clerk and business day.
 */
using System;
using System.Collections.Generic;
using Brinofen.BusinessObjects.LiveLink;
using System.Globalization;

namespace Brinofen.POS.NewPOSTLD.BusinessObjects {
    public class TldCashier {
        #region fields
        private int _registerId;
        /// <summary>
        /// Poll timestamp in yyyyMMddHHmmss form. ToSalesMain uses ParseExact with the invariant
        /// culture, so any other shape makes it throw FormatException.
        /// </summary>
        private string _pollDate;
        private string _recordSubType;
        private long _transactionId;
        private int _clerkId;
        private string _clerkName;
        #endregion

        #region ctor
        public TldCashier(int registerId, string pollDate, int clerkId, string clerkName, TldEvent tldEvent) {
            this._registerId = registerId;
            this._pollDate = pollDate;
            this._clerkId = clerkId;
            this._clerkName = clerkName;

            // The event's numeric value is one of the inputs to the ID, together with the register
            // and the poll date.
            this._transactionId = NewPOSTLD.GenerateTransactionId((int)tldEvent,registerId,this._pollDate);

            switch (tldEvent) {
                case TldEvent.CashierOpen:
                    this._recordSubType = Sales.GetRecordType(ControlRecordSubType.SIGN_ON);
                    break;
                case TldEvent.CashierClose:
                    this._recordSubType = Sales.GetRecordType(ControlRecordSubType.SIGN_OFF);
                    break;
                // Any event other than CashierOpen or CashierClose is recorded as an automatic
                // sign-off.
                default:
                    this._recordSubType = Sales.GetRecordType(ControlRecordSubType.AUTO_SIGN_OFF);
                    break;
            }

        }
        #endregion


        public List<Sales> ToSalesMain(int entityId, DateTime businessday) {
            // Converts the fourteen-digit poll timestamp into a "yyyy-MM-dd HH:mm:ss" string. Both
            // rows receive this string, not the DateTime.
            var dt = DateTime.ParseExact(this._pollDate, "yyyyMMddHHmmss", CultureInfo.InvariantCulture).ToString("yyyy-MM-dd HH:mm:ss"); 
            var salesMainList = new List<Sales>();

            // Control row, with zero quantity and amount. The subtype and the transaction ID
            // appear twice, as the fourth and third arguments and again as the twenty-second and
            // twenty-third.
            salesMainList.Add(
                new Sales(long.MinValue,
                          Sales.GetRecordType(SalesRecordType.Control)
                          , this._transactionId
                          , this._recordSubType,
                          entityId
                          , this._registerId
                          , dt
                          , 0
                          , 0
                          , this._clerkId
                          , this._clerkName
                          , string.Empty
                          , 0
                          , long.MinValue
                          , string.Empty
                          , 0
                          , 0
                          , 0
                          , 0
                          , string.Empty
                          , DateTime.Now
                          , this._recordSubType
                          , this._transactionId
                          , 0
                          , string.Empty
                          , long.MinValue
                          , businessday
                          , null));

            // Same arguments as the control row, except the record type and the sixteenth
            // argument. That argument is 1 here instead of 0, in the position where TldDiscount
            // passes its SequenceNo. DateTime.Now is read again for this row, so the two
            // timestamps can differ slightly.
            salesMainList.Add(
                new Sales(long.MinValue,
                          Sales.GetRecordType(SalesRecordType.NON_FINANCIAL)
                          , this._transactionId
                          , this._recordSubType,
                          entityId
                          , this._registerId
                          , dt
                          , 0
                          , 0
                          , this._clerkId
                          , this._clerkName
                          , string.Empty
                          , 0
                          , long.MinValue
                          , string.Empty
                          , 1
                          , 0
                          , 0
                          , 0
                          , string.Empty
                          , DateTime.Now
                          , this._recordSubType
                          , this._transactionId
                          , 0
                          , string.Empty
                          , long.MinValue
                          , businessday
                          , null));

            return salesMainList;
        }
    }
}
