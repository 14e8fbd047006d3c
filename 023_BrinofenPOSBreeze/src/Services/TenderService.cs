/*
 * Reads tenders through the repository that IocHelper resolves, either for one docket or for a
 * whole query date.
 */
using Brinofen.POS.Breeze.BusinessObjects;
using System;

namespace Brinofen.POS.Breeze.Services
{
    public class TenderService
    {
        public static TenderList GetTenders(short site,
            DateTime date,
            DateTime time,
            int posID,
            short shift,
            short operatorID,
            int docket)
        {
            return IocHelper.BreezeFactory.GetTendersRepository().GetTendersList(site, date, time, posID, shift, operatorID, docket);
        }

        /// <summary>
        /// Unlike the other date-based reads in these services, this one takes no record type.
        /// </summary>
        public static TenderList GetTendersOnly(DateTime queryDate)
        {
            return IocHelper.BreezeFactory.GetTendersRepository()
                .GetTenderOnlyList(queryDate);
        }
    }
}
