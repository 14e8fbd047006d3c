/*
 * Writes a sale's header with its records, or checks whether a sale already exists, through the
 * sales repository resolved by IocHelper; each method returns the repository's boolean unchanged.
 */
using Brinofen.POS.Breeze.BusinessObjects;
using Brinofen.POS.Breeze.Data;

namespace Brinofen.POS.Breeze.Services
{
    public class SalesMainService
    {
        public static bool InsertSalesMain(SalesMainRecord header, SalesMainRecordList recordList)
        {
            return IocHelper.BreezeFactory.GetSalesMainRepository().InsertSaleTransaction(header, recordList);
        }

        public static bool CheckExistSalesMain(SalesMainRecord salesMainRecord)
        {
            return IocHelper.BreezeFactory.GetSalesMainRepository().CheckTransactionExist(salesMainRecord);
        }
    }
}
