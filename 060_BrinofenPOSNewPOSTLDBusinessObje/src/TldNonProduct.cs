/*
 * Converts a non-product charge, held as plain quantity, amount, tax and rate values, into a
 * single payment-method Sales record with a description-detail subtype. The quantity, amount and
 * tax are scaled by the check multiplier.
 */
namespace Brinofen.POS.NewPOSTLD.BusinessObjects
{
    using Brinofen.BusinessObjects.LiveLink;
    using Brinofen.POS.Common;
    using SalesRecordType = Brinofen.BusinessObjects.LiveLink.SalesRecordType;
    using System;
    using System.Collections.Generic;

    public class TldNonProduct
    {
        public string PluCode { get; set; }
        public Double Quantity { get; set; }
        public decimal Amount { get; set; }
        public decimal Tax { get; set; }
        public decimal TaxRate { get; set; }
        public long ParentId { get; set; }

        /// <summary>
        /// The caller's counter is advanced by reference, so with sequenceNo 4 the record takes 5
        /// and the caller next continues from 5.
        /// </summary>
        public List<Sales> ToSalesMain(TldCheck checkInfo, ref int sequenceNo)
        {
            var sales = new List<Sales>();
           
            // Any rate above zero marks it Taxable, and zero or negative rates give TaxExempt;
            // this label fills the slot where an item's type name would sit.
            var taxType = TaxRate > 0 ? "Taxable" : "TaxExempt";

            // The apply-tax flag is always 1 here, whatever the taxType label says.
            sales.Add(new Sales(
                long.MinValue,
                Sales.GetRecordType(SalesRecordType.PaymentMethod),
                checkInfo.TransactionId,
                Sales.GetRecordType(ControlRecordSubType.DescriptionDetail),
                checkInfo.EntityId,
                checkInfo.RegisterId,
                checkInfo.PollDate, 
                Quantity * checkInfo.Multiplier, 
                Amount * checkInfo.Multiplier, 
                checkInfo.ClerkId,
                checkInfo.ClerkName,
                string.Empty,
                0, 
                0,
                taxType, 
                ++sequenceNo,
                0, 
                1,
                Tax * checkInfo.Multiplier,
                string.Empty,
                DateTime.Now, 
                Sales.GetRecordType(ControlRecordSubType.DescriptionDetail), 
                checkInfo.POSTransactionId,
                checkInfo.TransactionVersion,
                string.Empty, 
                ParentId,
                checkInfo.BusinessDay,
                null));

            return sales;
        }

    }
}
