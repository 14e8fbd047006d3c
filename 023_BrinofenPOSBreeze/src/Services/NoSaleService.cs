/*
 * Passes a date and record type string to the no-sale repository and returns its NoSaleList.
 */
using Brinofen.POS.Breeze.BusinessObjects;
using System;

namespace Brinofen.POS.Breeze.Services
{
    public class NoSaleService
    {
        public static NoSaleList GetNoSale(DateTime date, string recordType)
        {
            return IocHelper.BreezeFactory.GetNoSaleRepository().GetNoSaleList(date, recordType);
        }
    }
}
