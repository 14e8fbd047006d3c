/*
 * Writes a sale header together with its list of line records, and checks whether a given
 * transaction already exists; both operations return a bool.
 */
using Brinofen.POS.Breeze.BusinessObjects;

namespace Brinofen.POS.Breeze.Interfaces
{
    public interface ISalesMainRepository
    {
        bool InsertSaleTransaction(SalesMainRecord header, SalesMainRecordList recordList);
		bool CheckTransactionExist(SalesMainRecord salesMainRecord);
    }
}
