/*
 * Declares a builder that turns raw DataRow rows, or an already built header SalesItemRecord, into
 * SalesItemRecord objects for sales, delivery, refund, tax, drawer loan, drawer bleed and cashier
 * close data, plus an internal enum of transaction kinds.
 */
using System.Data;
using Brinofen.POS.Common.Base.BusinessObjects;

namespace Brinofen.POS.HomeService.BusinessObjects
{
    public interface ISalesItemBuilder
    {
        SalesItemRecord GetSalesItemRecord(DataRow row);
        SalesItemRecord GetSalesItemHeader(DataRow row);
        SalesItemRecord GetUpdatetimeRecord(DataRow headerRow);
        /// <summary>
        /// Overload of the DataRow version that starts from an already built header record instead.
        /// </summary>
        SalesItemRecord GetUpdatetimeRecord(SalesItemRecord headerRow);
        SalesItemRecord GetSOSItemRecord(DataRow row);
        SalesItemRecord GetDeliveryItemRecord(DataRow row);
        SalesItemRecord GetDeliveryFinancialRecord(DataRow row);
        /// <summary>
        /// Refund records are derived from a header record rather than read from a row.
        /// </summary>
        SalesItemRecord GetRefundsRecord(SalesItemRecord headerRecord);
        SalesItemRecord GetRefundsHeaderRecord(SalesItemRecord headerRecord);
        SalesItemRecord GetSalesTaxRecord(DataRow headerRow);
        SalesItemRecord GetDeliveryTaxRecord(DataRow headerRow);


        //Drawer Loan/Bleed Cashier Close

        SalesItemRecord GetDrawerLoanHeader(DataRow row);
        SalesItemRecord GetDrawerBleedHeader(DataRow row);
        SalesItemRecord GetCloseOutHeader(DataRow row);
        /// <summary>
        /// These three take the header records produced by the matching header methods above.
        /// </summary>
        SalesItemRecord GetDrawerLoanRecord(SalesItemRecord headerRecord);
        SalesItemRecord GetDrawerBleedRecord(SalesItemRecord headerRecord);
        SalesItemRecord GetCashierCloseRecord(SalesItemRecord headerRecord);
    }

    /// <summary>
    /// Only Payment is given a value (0); the rest follow in order, so Discount is 1 and Voucher is
    /// 5.
    /// </summary>
    internal enum TransactionTypeEnum
    {
        Payment = 0,
        Discount,
        VoucherExcess,
        MenuItem,
        Header,
        Voucher
    }
}
