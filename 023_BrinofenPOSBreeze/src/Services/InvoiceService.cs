/*
 * Fetches invoices through the repository that IocHelper resolves: either one date's unique
 * invoices or the item sales of one docket.
 */
using Brinofen.POS.Breeze.BusinessObjects;
using System;

namespace Brinofen.POS.Breeze.Services
{
    public class InvoiceService
    {
        /// <summary>
        /// The MxDEMType's member name becomes the record type string.
        /// </summary>
        public static InvoiceList GetUniqueInvoices(DateTime queryDate, MxDEMType type)
        {
            return IocHelper.BreezeFactory.GetInvoicesRepository().GetUniqueInvoicesList(queryDate, type.ToString());
        }

        public static InvoiceList GetInvoices(short site, DateTime date, DateTime time, int posID, short shift, short operatorID, int docket)
        {
            return IocHelper.BreezeFactory.GetInvoicesRepository().GetItemSalesForInvoiceList(site, date, time, posID, shift, operatorID, docket);
        }
    }
}
