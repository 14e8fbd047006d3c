/*
 * Lists the unique invoices for a date and type, and fetches the item sales of one invoice using
 * its full transaction key.
 */
using System;
using Brinofen.POS.Breeze.BusinessObjects;

namespace Brinofen.POS.Breeze.Interfaces
{
    public interface IInvoicesRepository
    {
		InvoiceList GetUniqueInvoicesList(DateTime queryDate, string type);
        InvoiceList GetItemSalesForInvoiceList(short site, DateTime date, DateTime time, int posID, short shift
                                               , short operatorID, int docket);
    }
}
