/*
 * Reads no-sale records for a query date and a record-type string.
 */
using System;
using Brinofen.POS.Breeze.BusinessObjects;

namespace Brinofen.POS.Breeze.Interfaces
{
    public interface INoSaleRepository
    {
        NoSaleList GetNoSaleList(DateTime queryDate, string recordType);
    }
}
