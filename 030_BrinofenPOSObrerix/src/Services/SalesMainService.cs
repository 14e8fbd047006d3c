/*
 * Inserts sales through the LiveLink service and, on success, records the first sale's header
 * through SyncService.
 */
using System.Collections.Generic;
using Brinofen.BusinessObjects.LiveLink;
using Brinofen.POS.Obrerix.Services.Interface;
using System.Windows.Forms;


namespace Brinofen.POS.Obrerix.Services
{
    public class SalesMainService : ISalesMainService
    {
        public bool Insert(List<Sales> sales, bool insertMxTransaction = true)
        {
            // Read before the insert, so an empty list throws ArgumentOutOfRangeException; only
            // this first item is recorded.
            var salesItem = sales[0];
            var ret = Brinofen.Services.LiveLink.SalesMainService.Insert(sales, true, true, true, true);
            // Lets the Windows Forms message loop process pending messages between the blocking
            // calls.
            Application.DoEvents();
            if (ret)
            {
                if (insertMxTransaction)
                {
                    SyncService.InsertMxTransaction(salesItem);
                }
            }
            Application.DoEvents();
            return ret;
        }
    }
}
