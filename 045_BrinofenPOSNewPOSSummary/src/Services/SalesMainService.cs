/*
 * Wraps the shared LiveLink sales insert for this gateway. One overload inserts a single list with
 * no transaction passed in. The other inserts reversed sales and then new sales in one database
 * transaction, committed only if both inserts report success. Both overloads call
 * Application.DoEvents afterwards so pending Windows messages get handled.
 */
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Windows.Forms;
using Brinofen.BusinessObjects.LiveLink;
using Brinofen.POS.NewPOSSummary.Services.Interface;
using Brinofen.Services.LiveLink;

namespace Brinofen.POS.NewPOSSummary.Services
{
    public class SalesMainService : ISalesMainService
    {
        /// <summary>
        /// Insert list of sales to database
        /// </summary>
        /// <param name="sales"></param>
        public bool Insert(List<Sales> sales)
        {
            var result = Brinofen.Services.LiveLink.SalesMainService.Insert(sales, true, true, true, true, null);
            Application.DoEvents();
            return result;
        }

        /// <summary>
        /// Insert list of sales to database
        /// </summary>
        /// <param name="reversedSales"></param>
        /// <param name="newSales"></param>
        public bool Insert(List<Sales> reversedSales, List<Sales> newSales)
        {
            var transaction = Brinofen.Common.Data.DataHelper.BeginTransaction();
            // Reversals are written first; if they fail, the new sales are never inserted and the
            // rollback discards anything already written in the transaction.
            var result = Brinofen.Services.LiveLink.SalesMainService.Insert(reversedSales, false, false, true, true, transaction);

            if (result)
            {
                result = Brinofen.Services.LiveLink.SalesMainService.Insert(newSales, false, true, true, true, transaction);
            }

            if (result)
                Brinofen.Common.Data.DataHelper.CommitTransaction(transaction);
            else
                Brinofen.Common.Data.DataHelper.RollbackTransaction(transaction);

            Application.DoEvents();
            return result;
        }
    }
}
