/*
 * Builds the day-close readings and the per-cashier deletion lines from ReportRepository for one
 * DayClose, stamping each with that day's business day and poll date. The opening and closing
 * readings differ only in the second argument passed to GetReading, 1 or 0. Both deletion lists
 * can fold manager voids into the ordinary figures, then drop lines whose count and amount are
 * both zero.
 */
using System.Collections.Generic;
using System.Linq;
using Brinofen.POS.Obrerix.BusinessObjects;
using Brinofen.POS.Obrerix.Data;

namespace Brinofen.POS.Obrerix.Services
{
    public class ReportService
    {
        private readonly ReportRepository _reportRepository = new ReportRepository();

        public OpeningReading GetOpeningReading(DayClose dayClose)
        {
            var amount = _reportRepository.GetReading(dayClose.BusinessDay, 1);
            var openingReading = new OpeningReading(dayClose.BusinessDay, dayClose.PollDate, amount);
            return openingReading;
        }

        public ClosingReading GetClosingReading(DayClose dayClose)
        {
            var amount = _reportRepository.GetReading(dayClose.BusinessDay, 0);
            var closingReading = new ClosingReading(dayClose.BusinessDay, dayClose.PollDate, amount);
            return closingReading;
        }

        public List<DeletionBefore> GetDeletionBeforePerCashierList(DayClose dayClose)
        {
            var cashierDeletionList = _reportRepository.GetCashierDeletionBeforeByBusinessDay(dayClose.BusinessDay);
            if (ObrerixConfiguration.ObrerixDeletionUseManagerVoid)
            {
                IncludeManagerValueToDeletion(cashierDeletionList);
            }

            // Example: a line with Count 0, Amount 0, MgrCount 2 and MgrAmount 5 is kept only when
            // manager voids are folded in, because Count then becomes 2.
            return cashierDeletionList.Where(x => x.Count != 0d || x.Amount != decimal.Zero)
                .Select(line => new DeletionBefore(dayClose.BusinessDay, dayClose.PollDate, line))
                .ToList();
        }

        public List<DeletionAfter> GetDeletionAfterPerCashierList(DayClose dayClose)
        {
            var cashierDeletionList = _reportRepository.GetCashierDeletionAfterByBusinessDay(dayClose.BusinessDay);
            if (ObrerixConfiguration.ObrerixDeletionUseManagerVoid)
            {
                IncludeManagerValueToDeletion(cashierDeletionList);
            }

            return cashierDeletionList.Where(x => x.Count != 0d || x.Amount != decimal.Zero)
                .Select(line => new DeletionAfter(dayClose.BusinessDay, dayClose.PollDate, line))
                .ToList();
        }

        /// <summary>
        /// Changes the repository's lines in place; each list is fetched fresh just before this
        /// call, so the manager values are added once per fetch.
        /// </summary>
        private void IncludeManagerValueToDeletion(CashierDeletionList cashierDeletionList)
        {
            foreach (var cashierDeletion in cashierDeletionList)
            {
                cashierDeletion.Count = cashierDeletion.Count + cashierDeletion.MgrCount;
                cashierDeletion.Amount = cashierDeletion.Amount + cashierDeletion.MgrAmount;
            }
        }
    }
}
