/*
 * Exposes the LiveLink sales-main operations through ISalesMainService. Each call is passed to the
 * static implementation, then Application.DoEvents lets the Windows Forms message loop handle
 * pending messages before the result is returned.
 */
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Windows.Forms;
using Brinofen.BusinessObjects.LiveLink;
using Brinofen.POS.NewPOSTLD.Services.Interface;
using SalesMainServiceImpl = Brinofen.Services.LiveLink.SalesMainService;

namespace Brinofen.POS.NewPOSTLD.Services
{
    public class SalesMainService :ISalesMainService
    {
        public bool Insert(List<Sales> sales)
        {
            // Passes true for all four flags and a null SqlTransaction, so no transaction is
            // supplied from this side.
            var result = SalesMainServiceImpl.Insert(sales, true, true, true, true, (SqlTransaction)null);
            Application.DoEvents();
            return result;
        }

        public bool CheckTransactionExists(int entityID, System.DateTime businessDay, int registerID, long transactionID, int transactionVersion)
        {
            var result = SalesMainServiceImpl.CheckTransactionExists(entityID, businessDay, registerID, transactionID, transactionVersion);
            Application.DoEvents();
            return result;
        }
    }
}
