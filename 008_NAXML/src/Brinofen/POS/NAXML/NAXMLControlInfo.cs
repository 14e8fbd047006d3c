/*
 * Turns one parsed OtherEvent control message into a flat list of Sales rows. The constructor
 * copies the transaction, register, clerk and timing values out of the event into private
 * properties and keeps the event itself. GetSalesList then emits a header row built from those
 * values, followed by detail rows. To build the detail rows, the code checks the runtime type of
 * the event's Item and dispatches to one of four GetControlInfoRecord overloads, each mapping an
 * audit status to a begin or end subtype. Every row reuses the identity and date columns set at
 * construction, and the entity ID is static, so it is shared across instances.
 */
using System;
using System.Collections.Generic;
using Brinofen.BusinessObjects.LiveLink;
using Brinofen.Services.LiveLink;
using RENVATEC.Utilities;

namespace Brinofen.POS.NAXML
{
    /// <summary>
    /// Holds no public state except the static EntityId; every other value is private and reaches
    /// callers only through the Sales rows returned by GetSalesList.
    /// </summary>
    class  NAXMLControlInfo
    {
        #region Table Static Fields
        /// <summary>
        /// Static, so each constructor call overwrites it for every instance, and rows built later
        /// from an earlier instance carry the most recently assigned entity ID.
        /// </summary>
        public static int EntityId { get; set; }
        #endregion

        #region General Fields
        /// <summary>
        /// This and POSTransactionID are parsed from the same event TransactionID text, so the two
        /// always hold equal values.
        /// </summary>
        private Int64 TransactionID { get; set; }
        private Int64 POSTransactionID { get; set; }
        private int RegisterID { get; set; }
        private DateTime BusinessDate { get; set; }
        private int ClerkID { get; set; }
        private string ClerkName { get; set; }
        /// <summary>
        /// Synced through CustomerID hold the fixed defaults assigned by InitMandatoryField; the
        /// event data never changes them.
        /// </summary>
        private int Synced { get; set; }
        /// <summary>
        /// Kept as preformatted text built in the constructor, and passed unchanged into every row.
        /// </summary>
        private string PollDate { get; set; }
        private string SyncToken { get; set; }
        private int TransactionVersion { get; set; }
        private string PriceLevel { get; set; }
        private DateTime DateAdded { get; set; }
        private int SequenceNo { get; set; }
        private Int64 ParentId { get; set; }
        private int Flag { get; set; }
        private int ApplyTax { get; set; }
        private decimal ItemTax { get; set; }
        private string CustomerID { get; set; }
        #endregion

        #region private fields
        /// <summary>
        /// Kept so GetControlInfoDetailRecord can read the event's Item later, when GetSalesList
        /// runs after construction.
        /// </summary>
        private OtherEvent NAXMLOtherEvent { get; set; }

        #endregion
        
        /// <summary>
        /// Constructor
        /// </summary>
        public NAXMLControlInfo(OtherEvent otherEvent, int entityID)
        {
            // This runs first so the fixed defaults are in place before the event-specific fields
            // are assigned.
            InitMandatoryField();
            // Int64.Parse and Int32.Parse throw on null or non-numeric text, so a malformed
            // TransactionID or RegisterID makes the whole construction fail.
            TransactionID = Int64.Parse(otherEvent.TransactionID);
            POSTransactionID = Int64.Parse(otherEvent.TransactionID);
            RegisterID = Int32.Parse(otherEvent.RegisterID);
            BusinessDate = otherEvent.BusinessDate;
            // The numeric clerk column comes from UtilityService.GetIntID applied to the cashier
            // text, while ClerkName on the next line keeps that same text unchanged.
            ClerkID = UtilityService.GetIntID(otherEvent.CashierID);
            ClerkName = otherEvent.CashierID;
            // Joins the date part of EventEndDate and the time part of EventEndTime with a space.
            // The date is a four-digit year, an abbreviated month name from the current culture
            // and a two-digit day, and the time is 24-hour with seconds.
            PollDate = otherEvent.EventEndDate.ToString("yyyy-MMM-dd") + " " + otherEvent.EventEndTime.ToString("HH:mm:ss");
            NAXMLOtherEvent = otherEvent;
            EntityId = entityID;
        }

        /// <summary>
        /// Public, so calling it again after construction resets these defaults and restamps
        /// DateAdded, while the event-derived values stay as they are.
        /// </summary>
        public void InitMandatoryField()
        {
            Synced = 0;
            SyncToken = null;
            TransactionVersion = 0;
            PriceLevel = "";
            // Local clock time at the moment of the call, shared by every row this instance
            // builds.
            DateAdded = DateTime.Now;
            SequenceNo = 0;
            ParentId = 0;
            Flag = 0;
            ApplyTax = 0;
            ItemTax = 0;
            CustomerID = "";
        }

        /// <summary>
        /// Return sales records
        /// </summary>
        /// <returns></returns>
        public SalesList GetSalesList()
        {
            // The header row is added before any detail row, so it is always first in the returned
            // list, even when no detail rows are produced.
            SalesList salesList = new SalesList();
            salesList.AddSalesRecord(GetControlInfoHeaderRecord()); 
            salesList.AddRange(GetControlInfoDetailRecord()); 
            return salesList;
        }

        /// <summary>
        /// Return control info header recoord.
        /// </summary>
        /// <returns></returns>
        private Sales GetControlInfoHeaderRecord()
        {
            // The header uses the Header record type with the POSIdentity subtype, while every
            // detail row uses the ControlInfo record type.
            string recordtype = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Header);
            string SubType = EnumUtils<HeaderRecordSubType>.GetClassName(HeaderRecordSubType.POSIdentity);

            //all control info message type
            string MessageType = "OtherEvent";
            // The tender columns and quantity are zero because the header row describes the event
            // as a whole rather than any tender.
            Int64 TenderType = 0;
            string TenderName = "";
            double Quantity = 0;
            decimal TenderAmount = 0;

            // The first argument and the last two arguments are literal zeros in every row this
            // class builds.
            return (new Sales(0,
                                   recordtype,
                                   TransactionID,
                                   SubType,
                                   EntityId,
                                   RegisterID,
                                   PollDate,
                                   Quantity,
                                   TenderAmount,
                                   ClerkID,
                                   ClerkName,
                                   CustomerID,
                                   Synced,
                                   TenderType,
                                   TenderName,
                                   SequenceNo,
                                   Flag,
                                   ApplyTax,
                                   ItemTax,
                                   PriceLevel,
                                   DateAdded,
                                   MessageType,
                                   POSTransactionID,
                                   TransactionVersion,
                                   SyncToken,
                                   ParentId,
                                   BusinessDate,
                                   0,
                                   0));
        }
        
        /// <summary>
        /// Return control info detail records.
        /// </summary>
        /// <returns></returns>
        private SalesList GetControlInfoDetailRecord()
        {
            // Returned empty when the Item is missing or of an unhandled type, so these failures
            // only log and never throw here.
            SalesList tempSalesList = new SalesList();
            // A missing Item is logged and yields an empty list, so GetSalesList returns the
            // header row alone.
            if (NAXMLOtherEvent.Item == null)
            {
                MxLogger.LogError(MxLogger.LogCategory.POSIntegration, "No Control Info in the OtherEvent.");
                return tempSalesList;
            }
            // Dispatch is by runtime type and the first matching check wins. Each branch casts
            // with as, so the matching GetControlInfoRecord overload is chosen at compile time.
            if (NAXMLOtherEvent.Item is ShiftDetail)
                tempSalesList.AddRange(GetControlInfoRecord(NAXMLOtherEvent.Item as ShiftDetail));
            else if (NAXMLOtherEvent.Item is DayDetail)
                tempSalesList.AddRange(GetControlInfoRecord(NAXMLOtherEvent.Item as DayDetail));
            else if (NAXMLOtherEvent.Item is RegisterDetail)
                tempSalesList.AddRange(GetControlInfoRecord(NAXMLOtherEvent.Item as RegisterDetail));
            else if (NAXMLOtherEvent.Item is CashierDetail)
                tempSalesList.AddRange(GetControlInfoRecord(NAXMLOtherEvent.Item as CashierDetail));
            else
            {
                // Any other Item type is logged by its full type name and contributes no rows.
                MxLogger.LogError(MxLogger.LogCategory.POSIntegration, "Undefined Control Info Type : {0}", NAXMLOtherEvent.Item.GetType().ToString());
            }

            return tempSalesList;
        }

        /// <summary>
        /// Emits exactly one ControlInfo row for a shift event, with zero quantity and zero tender
        /// columns.
        /// </summary>
        private SalesList GetControlInfoRecord(ShiftDetail shiftDetail)
        {
            SalesList tempSalesList = new SalesList();
            string recordtype = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.ControlInfo);
            string subtype;
            // open maps to ShiftBegin, and close and closed both map to ShiftEnd. Any other status
            // still produces a row, with the literal subtype Undefined.
            switch (shiftDetail.detailType)
            {
                case auditStatus.open:
                    subtype = EnumUtils<ControlRecordSubType>.GetClassName(ControlRecordSubType.ShiftBegin);
                    break;
                case auditStatus.close:
                case auditStatus.closed:
                    subtype = EnumUtils<ControlRecordSubType>.GetClassName(ControlRecordSubType.ShiftEnd);
                    break;
                default:
                    subtype = "Undefined";
                    break;
            }

            string messageType = "ShiftDetail";
            Int64 TenderType = 0;
            string TenderName = "";
            double Quantity = 0;
            decimal TenderAmount = 0;

            tempSalesList.Add(new Sales(0,
                                   recordtype,
                                   TransactionID,
                                   subtype,
                                   EntityId,
                                   RegisterID,
                                   PollDate,
                                   Quantity,
                                   TenderAmount,
                                   ClerkID,
                                   ClerkName,
                                   CustomerID,
                                   Synced,
                                   TenderType,
                                   TenderName,
                                   SequenceNo,
                                   Flag,
                                   ApplyTax,
                                   ItemTax,
                                   PriceLevel,
                                   DateAdded,
                                   messageType,
                                   POSTransactionID,
                                   TransactionVersion,
                                   SyncToken,
                                   ParentId,
                                   BusinessDate,
                                   0,
                                   0));
            return tempSalesList;
        }
        /// <summary>
        /// Same shape as the shift overload: exactly one row, with DayBegin or DayEnd as the
        /// subtype and DayDetail as the message type.
        /// </summary>
        private SalesList GetControlInfoRecord(DayDetail dayDetail)
        {
            SalesList tempSalesList = new SalesList();
            string recordtype = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.ControlInfo);
            string subtype;
            // The open, close and closed statuses map as in the shift overload, and any other
            // status falls back to Undefined.
            switch (dayDetail.detailType)
            {
                case auditStatus.open:
                    subtype = EnumUtils<ControlRecordSubType>.GetClassName(ControlRecordSubType.DayBegin);
                    break;
                case auditStatus.close:
                case auditStatus.closed:
                    subtype = EnumUtils<ControlRecordSubType>.GetClassName(ControlRecordSubType.DayEnd);
                    break;
                default:
                    subtype = "Undefined";
                    break;
            }

            string messageType = "DayDetail";
            Int64 TenderType = 0;
            string TenderName = "";
            double Quantity = 0;
            decimal TenderAmount = 0;

            tempSalesList.Add(new Sales(0,
                                   recordtype,
                                   TransactionID,
                                   subtype,
                                   EntityId,
                                   RegisterID,
                                   PollDate,
                                   Quantity,
                                   TenderAmount,
                                   ClerkID,
                                   ClerkName,
                                   CustomerID,
                                   Synced,
                                   TenderType,
                                   TenderName,
                                   SequenceNo,
                                   Flag,
                                   ApplyTax,
                                   ItemTax,
                                   PriceLevel,
                                   DateAdded,
                                   messageType,
                                   POSTransactionID,
                                   TransactionVersion,
                                   SyncToken,
                                   ParentId,
                                   BusinessDate,
                                   0,
                                   0));
            return tempSalesList;
        }
        /// <summary>
        /// Unlike the other overloads, emits one row per tender entry rather than a single summary
        /// row.
        /// </summary>
        private SalesList GetControlInfoRecord(RegisterDetail registerDetail)
        {
            SalesList tempSalesList = new SalesList();
            string recordtype = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.ControlInfo);
            string subtype;
            // open maps to RegisterOpen, close or closed maps to RegisterClose, and anything else
            // maps to Undefined, shared by all of this event's tender rows.
            switch (registerDetail.detailType)
            {
                case auditStatus.open:
                    subtype = EnumUtils<ControlRecordSubType>.GetClassName(ControlRecordSubType.RegisterOpen);
                    break;
                case auditStatus.close:
                case auditStatus.closed:
                    subtype = EnumUtils<ControlRecordSubType>.GetClassName(ControlRecordSubType.RegisterClose);
                    break;
                default:
                    subtype = "Undefined";
                    break;
            }

            // Each tender entry starts from this base and appends its own suffixes, so suffixes
            // never carry over between iterations.
            string baseMessageType = "RegisterDetail";

            // An empty TenderInfo array yields no rows at all for this register event.
            for (int i = 0; i < registerDetail.TenderInfo.Length; i++)
            {
                TenderInfo tenderInfo = registerDetail.TenderInfo[i];
                string messageType = baseMessageType;
                // TenderType is derived from the tender code through UtilityService.GetLongID,
                // while TenderName keeps the code text. For example, code CHK with subcode 2
                // becomes CHK-2, and a null or empty subcode leaves just CHK.
                Int64 TenderType = UtilityService.GetLongID(tenderInfo.Tender.TenderCode);
                string TenderName = tenderInfo.Tender.TenderCode;
                if(!string.IsNullOrEmpty(tenderInfo.Tender.TenderSubCode))
                {
                    TenderName += "-" + tenderInfo.Tender.TenderSubCode;
                }
                // Each tender row counts as one unit, unlike the shift, day and cashier rows,
                // which use zero.
                double Quantity = 1;
                // Reads the decimal held by the amount wrapper; this is the unsigned starting
                // value before the change flag is checked below.
                decimal TenderAmount = tenderInfo.TenderAmount.Value;
                // This local shadows the CustomerID property. Only register tender records carry the
                // account's "ID-Name" text, and all other records use the property's empty string.
                string CustomerID = "";
                if (tenderInfo.AccountInfo != null)
                {
                    CustomerID = tenderInfo.AccountInfo.AccountID + "-" + tenderInfo.AccountInfo.AccountName;
                    // The account name is appended to the message type, so rows for different
                    // accounts can be told apart by message type alone.
                    messageType += "-" + tenderInfo.AccountInfo.AccountName;
                }
                // Change given back is stored as a negative amount and tagged in the message type.
                // For example, an entry of 20.00 with account name Acct and the change flag set
                // becomes -20.00 with the message type RegisterDetail-Acct-Change.
                if (tenderInfo.ChangeFlag.value == yesNo.yes)
                {
                    TenderAmount = TenderAmount * -1;
                    messageType += "-Change";
                }
                tempSalesList.Add(new Sales(0,
                                   recordtype,
                                   TransactionID,
                                   subtype,
                                   EntityId,
                                   RegisterID,
                                   PollDate,
                                   Quantity,
                                   TenderAmount,
                                   ClerkID,
                                   ClerkName,
                                   CustomerID,
                                   Synced,
                                   TenderType,
                                   TenderName,
                                   SequenceNo,
                                   Flag,
                                   ApplyTax,
                                   ItemTax,
                                   PriceLevel,
                                   DateAdded,
                                   messageType,
                                   POSTransactionID,
                                   TransactionVersion,
                                   SyncToken,
                                   ParentId,
                                   BusinessDate,
                                   0,
                                   0));
            }
            return tempSalesList;
        }
        /// <summary>
        /// Emits exactly one row that totals every tender entry, with CashierIn or CashierOut as
        /// the subtype.
        /// </summary>
        private SalesList GetControlInfoRecord(CashierDetail cashierDetail)
        {
            SalesList tempSalesList = new SalesList();
            string recordtype = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.ControlInfo);
            string subtype;
            // The open, close and closed statuses map as in the other overloads, and any unlisted
            // status falls back to Undefined.
            switch (cashierDetail.detailType)
            {
                case auditStatus.open:
                    subtype = EnumUtils<ControlRecordSubType>.GetClassName(ControlRecordSubType.CashierIn);
                    break;
                case auditStatus.close:
                case auditStatus.closed:
                    subtype = EnumUtils<ControlRecordSubType>.GetClassName(ControlRecordSubType.CashierOut);
                    break;
                default:
                    subtype = "Undefined";
                    break;
            }

            string messageType = "CashierDetail";
            Int64 TenderType = 0;
            string TenderName = "";
            double Quantity = 0;
            decimal TenderAmount = 0;
            // Sums all the tender amounts into one value; for example, entries of 10.00 and 5.50
            // give 15.50. An empty array still emits a row with amount 0, and the change flags are
            // not applied here, so no entry is negated.
            for (int i = 0; i < cashierDetail.TenderInfo.Length; i++)
            {
                TenderAmount += cashierDetail.TenderInfo[i].TenderAmount.Value;
            }

            // This row uses the CustomerID property, which stays an empty string because only
            // register tender rows fill in account text.
            tempSalesList.Add(new Sales(0,
                                   recordtype,
                                   TransactionID,
                                   subtype,
                                   EntityId,
                                   RegisterID,
                                   PollDate,
                                   Quantity,
                                   TenderAmount,
                                   ClerkID,
                                   ClerkName,
                                   CustomerID,
                                   Synced,
                                   TenderType,
                                   TenderName,
                                   SequenceNo,
                                   Flag,
                                   ApplyTax,
                                   ItemTax,
                                   PriceLevel,
                                   DateAdded,
                                   messageType,
                                   POSTransactionID,
                                   TransactionVersion,
                                   SyncToken,
                                   ParentId,
                                   BusinessDate,
                                   0,
                                   0));
            return tempSalesList;
        }
    }
}
