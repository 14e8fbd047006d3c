/*
 * Holds the string codes, field names and enums shared across the Obrerix import: record types and
 * subtypes, void and manager-void field names, speed-of-service event names, order line codes,
 * transaction type codes and a date-time pattern. The nested classes only group constants and
 * carry no behaviour.
 */
using System;

namespace Brinofen.POS.Obrerix
{
    // ReSharper disable InconsistentNaming
    // POS related constants
    public class PosConst
    {
        /// <summary>
        /// Returned by ObrerixPos.PosName.
        /// </summary>
        public const string PosName = "Obrerix";

        //Record Type
        public const string RecordType_Header = "H";
        public const string RecordType_Financial = "F";
        public const string RecordType_Control = "C";
        public const string RecordType_Item = "I";
        public const string RecordType_ItemVoid = "IV";

        //Record Sub Type
        public const string RecordSubType_Sales = "Sales";
        public const string RecordSubType_DayClose = "DayClose";
        public const string RecordSubType_Cancelled = "Cancelled";
        public const string RecordSubType_DrawerSkim = "DrawerSkim";
        /// <summary>
        /// The stored value is DrawerLoan, so any comparison must use the value rather than the
        /// constant's name.
        /// </summary>
        public const string RecordSubType_Loan = "DrawerLoan";
        public const string RecordSubType_NoSales = "NoSales";
        public const string RecordSubType_Training = "Training";
        public const string RecordSubType_Covers = "Covers";
        public const string RecordSubType_Discount = "Discount";
        public const string RecordSubType_Surcharge = "Surcharge";
        public const string RecordSubType_Tax = "Tax";
        public const string RecordSubType_Rounding = "Rounding";
        public const string RecordSubType_Payment = "Payment";
        public const string RecordSubType_Refunds = "Refunds";
        public const string RecordSubType_StaffAmenity = "Staff Amenity";

        public const string RecordSubType_OpeningReading = "OpeningReading";
        public const string RecordSubType_ClosingReading = "ClosingReading";

        /// <summary>
        /// ProcessPerDay looks up sync transactions of this subtype by a shift's TransactionId to
        /// decide whether that shift still needs inserting.
        /// </summary>
        public const string RecordSubType_CashierClose = "CashierClose";
        public const string RecordSubType_DeletionBefore = "DeletionBefore";
        public const string RecordSubType_DeletionAfter = "DeletionAfter";

        public class VoidFields
        {
            public const string TotalVoidAmount = "tvoid";
            public const string SubTotalVoidAmount = "stvoid";
            public const string TotalVoidCount = "cvoid";
            public const string SubTotalVoidCount = "scvoid";
        }

        /// <summary>
        /// Has the same four member names as VoidFields, so code can pick either the ordinary or
        /// the manager set with the same names.
        /// </summary>
        public class ManagerVoidFields
        {
            public const string TotalVoidAmount = "tmgrvoid";
            public const string SubTotalVoidAmount = "stmgrvoid";
            public const string TotalVoidCount = "cmgrvoid";
            public const string SubTotalVoidCount = "scmgrvoid";
        }

        public class SpeedOfServiceFields
        {
            public const string FirstItem = "first-key";
            public const string OrderTotal = "SubTotal";
            public const string OrderTender = "CheckClosed";
            public const string DrawerClose = "DrawerClosed";
        }

        //Obrerix Charge type
        public const string ServiceCharge = "Service Charge";

        //Order
        public const string MenuItem = "M";
        public const string Charge = "S";
        public const string Tender = "T";

        // Common
        public const string DateTimeFormat = "yyyy-MM-dd HH:mm:ss";

        /// <summary>
        /// The values are explicit and not consecutive, so casting a stored number to RefundType
        /// gives a named member only for -1, 11 or 28.
        /// </summary>
        public enum RefundType
        {
            Unknown = -1,
            Void = 11,
            Overring = 28
        }

        //Transactional Type
        public const string TransactionType_Pickup = "P";
        public const string TransactionType_Loan = "L";
        public const string TransactionType_NoSales = "N";

        /// <summary>
        /// Only DayClose has an explicit value; the rest follow in order, so OpeningReading is 2,
        /// ClosingReading 3, CashierClose 4, DeletionBefore 5 and DeletionAfter 6. Adding a member
        /// in the middle shifts every value after it.
        /// </summary>
        public enum TransactionIdGenerationCode
        {
            DayClose = 1,
            OpeningReading,
            ClosingReading,
            CashierClose,
            DeletionBefore,
            DeletionAfter
        }
    }
    // ReSharper restore InconsistentNaming
}
