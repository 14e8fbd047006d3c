/*
 * Turns one voided item into a single void Sales record. The sequence number and voided parent id
 * come from the constructor, and the shared transaction fields come from TldCheck. Quantity comes
 * from the item's voided count and price from its base or fixed price, both scaled by the check
 * multiplier, while tax stays at zero.
 */
namespace Brinofen.POS.NewPOSTLD.BusinessObjects
{
    using System;
    using Brinofen.BusinessObjects.LiveLink;
    using System.Collections.Generic;
    using Brinofen.POS.Common;
    using SalesRecordType = Brinofen.BusinessObjects.LiveLink.SalesRecordType;

    public class TldMenuItemVoid
    {
        private int _sequenceNo;
        private long _voidedParent;

        public TldMenuItemVoid(int sequenceNo, long voidedParent)
        {
            _sequenceNo = sequenceNo;
            _voidedParent = voidedParent;
        }

        public List<Sales> ToSalesMain(TldCheck checkInfo, Item item)
        {
            // A positive BPPrice wins; otherwise FixedBDPrice is used, so BPPrice 0 and
            // FixedBDPrice 2.50 with multiplier -1 gives an amount of -2.50.
            var itemPrice = item.BPPrice > 0 ? item.BPPrice : item.FixedBDPrice;

            // The chosen subtype fills both the record subtype and the later detail text slot of
            // the record.
            var financialRecordSubType = item.chgAfterTotal
                    ? Sales.GetRecordType(FinancialRecordSubType.TransactionVoidAfterTotal)
                    : Sales.GetRecordType(FinancialRecordSubType.TransactionVoid);

            // Convert throws on a non-numeric code or qtyVoided, while a null qtyVoided counts as
            // zero.
            return new List<Sales>
            {
                new Sales(
                    long.MinValue,
                    Sales.GetRecordType(SalesRecordType.Void),
                    checkInfo.TransactionId,
                    financialRecordSubType,
                    checkInfo.EntityId,
                    checkInfo.RegisterId,
                    checkInfo.PollDate,
                    Convert.ToDouble(item.qtyVoided) * checkInfo.Multiplier,
                    itemPrice * checkInfo.Multiplier,
                    checkInfo.ClerkId,
                    checkInfo.ClerkName,
                    string.Empty,
                    0,
                    Convert.ToInt64(item.code),
                    item.type.ToString(),
                    _sequenceNo,
                    item.VoidParentId ?? 0,
                    0,
                    decimal.Zero,
                    string.Empty,
                    DateTime.Now,
                    financialRecordSubType,
                    checkInfo.POSTransactionId,
                    checkInfo.TransactionVersion,
                    string.Empty,
                    _voidedParent,
                    checkInfo.BusinessDay,
                    null)
            };
        }
    }
}
