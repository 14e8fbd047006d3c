/*
 * Reads tenders either for one transaction, identified by site, date, time, POS, shift, operator
 * and docket, or the tender-only records for a query date.
 */
using System;
using Brinofen.POS.Breeze.BusinessObjects;

namespace Brinofen.POS.Breeze.Interfaces
{
    public interface ITendersRepository
    {
        TenderList GetTendersList(short site, DateTime date, DateTime time, int posID, short shift, short operatorID,
                                  int docket);

        TenderList GetTenderOnlyList(DateTime queryDate);
    }
}
