/*
 * Holds one sale's header as read from the point-of-sale source, with its tender, tax, discount
 * and void totals. CreateSalesRecord turns the header into live-link Sales records. Each record it
 * builds takes this header's TransactionId, register, cashier and poll time, plus the entity and
 * business day of its Shift. Every record made for one sale therefore shares those keys.
 */
using System;

using BLLSales = global::Brinofen.BusinessObjects.LiveLink.Sales;
using BLLSalesRecordType = global::Brinofen.BusinessObjects.LiveLink.SalesRecordType;

namespace Brinofen.POS.Gaap.Models
{
    public class GaapSalesHeader
    {
        /// <summary>
        /// Only CreateSalesRecord reads Shift, and it reads it without a null check, so Shift must
        /// be assigned before any record is built.
        /// </summary>
        public GaapShift Shift { get; set; }
        public int HeaderIndex { get; set; } // 1 to 6 digits
        /// <summary>
        /// Laid out as a leading 1, then the original register number zero-padded to 3, then the
        /// original transaction number zero-padded to 10. Each padded part passes through
        /// Gaap.Right with that same width.
        /// </summary>
        public long OldTransactionId { get { return long.Parse((1.ToString() + Gaap.Right(OriginalRegisterNumber.ToString().PadLeft(3, '0'), 3) + Gaap.Right(OriginalTransactionNumber.ToString().PadLeft(10, '0'), 10))); } }
        /// <summary>
        /// HeaderIndex is inserted as a six-digit block between register and transaction, and the
        /// transaction block shrinks to nine digits. When every block fills its width, the ID has
        /// 1+3+6+9 = 19 digits. It starts with 1, so it stays below long.MaxValue (about 9.22e18).
        /// </summary>
        public long TransactionId { get { return long.Parse((1.ToString() + Gaap.Right(OriginalRegisterNumber.ToString().PadLeft(3, '0'), 3) + Gaap.Right(HeaderIndex.ToString().PadLeft(6, '0'), 6) + Gaap.Right(OriginalTransactionNumber.ToString().PadLeft(9, '0'), 9))); } }
        public int CashierCode { get; set; }
        public string CashierName { get; set; }
        public int RegisterNumber { get; set; }
        public DateTime PollDate { get; set; }
        public decimal TransactionAmount { get; set; }
        public decimal TransactionTax { get; set; }
        public int ServiceTypeId { get; set; }
        public string ServiceTypeDescription { get; set; }
        public string NonTurnoverSales { get; set; }
        public int Covers { get; set; }
        public decimal SaleRounding { get; set; }
        public decimal VoidTotal { get; set; }
        public decimal Gratuity { get; set; }
        public decimal PaidoutAmount { get; set; }
        public string PayoutCode { get; set; }
        public int Location { get; set; }
        public decimal CashTendered { get; set; }
        public decimal CardTendered { get; set; }
        public decimal ChequeTendered { get; set; }
        public decimal TravellersChequeTendered { get; set; }
        public decimal AccountTendered { get; set; }
        public decimal DebitCardTendered { get; set; }
        public decimal StaffMealTendered { get; set; }
        public decimal VoucherTendered { get; set; }
        public decimal Misc1Tendered { get; set; }
        public decimal Misc2Tendered { get; set; }
        public decimal Misc3Tendered { get; set; }
        public decimal Misc4Tendered { get; set; }
        public decimal Misc5Tendered { get; set; }
        public string Misc1Description { get; set; }
        public string Misc2Description { get; set; }
        public string Misc3Description { get; set; }
        public string Misc4Description { get; set; }
        public string Misc5Description { get; set; }
        /// <summary>
        /// Held as a plain int rather than as the CardType enum.
        /// </summary>
        public int CardType { get; set; }
        public decimal Discount { get; set; }
        public int HeaderType { get; set; }
        public int OriginalRegisterNumber { get; set; }
        public int OriginalTransactionNumber { get; set; }
        public string DocketNumber { get; set; }
        /// <summary>
        /// Only an exact "T" marks a non-turnover sale.
        /// </summary>
        public bool IsNonTurnoverSale { get { return NonTurnoverSales == "T"; } }
        /// <summary>
        /// Compares HeaderType with SalesHeaderTypes.Void, whose value is 8.
        /// </summary>
        public bool IsVoid { get { return HeaderType == (int)SalesHeaderTypes.Void; } }
        /// <summary>
        /// Callers pass only what differs per record, since null optional arguments fall back to
        /// defaults. Counts, amounts, flag, tax flag and item tax become zero, customer and PLU
        /// code become empty, and parent becomes long.MinValue. The long sequenceNo is cast to int.
        /// </summary>
        public BLLSales CreateSalesRecord(BLLSalesRecordType recordType, string recordSubType, string subTypeDescription, long? sequenceNo = null, double? pollCount = null, decimal? pollAmount = null, long pluCodeId = 0, string pluCode = null, string customerId = null, int? flag = null, int? applyTax = null, decimal? itemTax = null, string priceLevel = null, long? parentId = null, decimal? itemDiscount = null)
        {
            // long.MinValue is passed first and TransactionId is passed twice. The mapping entity
            // is fixed at 100, per the inline note. The poll date is written as text on a 24-hour
            // clock. DateTime.Now stamps each build, so building the same record twice gives
            // different stamps.
            return new BLLSales(
                                    long.MinValue
                                  , BLLSales.GetRecordType(recordType)
                                  , TransactionId
                                  , recordSubType
                                  , Shift.EntityId
                                  , RegisterNumber
                                  , PollDate.ToString("yyyy-MM-dd HH:mm:ss")
                                  , pollCount ?? 0
                                  , pollAmount ?? 0m
                                  , CashierCode
                                  , CashierName
                                  , customerId ?? string.Empty
                                  , 100          // No mapping entity, this is just balancing
                                  , pluCodeId
                                  , pluCode ?? string.Empty
                                  , (int)(sequenceNo ?? 0)
                                  , flag ?? 0
                                  , applyTax ?? 0
                                  , itemTax ?? 0m
                                  , priceLevel ?? null
                                  , DateTime.Now
                                  , subTypeDescription
                                  , TransactionId
                                  , 0
                                  , string.Empty
                                  , parentId ?? long.MinValue
                                  , Shift.BusinessDay //(Use the shift day so we have paired record sets with the same day)
                                  , itemDiscount
                            );
        }
    }
}
