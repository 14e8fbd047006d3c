using System;
using System.Collections.Generic;
using Brinofen.Common.Data;
using Brinofen.POS.SUS.BusinessObjects;
using System.Linq;
using RENVATEC.Utilities;
using System.Globalization;
using System.Data.SqlClient;
using Brinofen.POS.SUS.Data;

namespace Brinofen.POS.SUS.Services
{
    public class SalesMainService
    {
        /// <summary>
        /// Inserts a List of transactions
        /// </summary>
        public static bool Insert(List<SalesMain> sales)
        {
            // All rows of one file share this database transaction and are committed or rolled
            // back together.
            var transaction = DataHelper.BeginTransaction();
            var noError = true;
            try
            {
                // Returns before committing, yet finally still commits the empty transaction
                // because noError is true.
                if (sales == null || sales.Count <= 0) { return true; }

                Dictionary<int, long> parentIds = new Dictionary<int, long>();
                

                

                long? parentId = null;
                // Holds the id of a header already in the database; every later row with that
                // TransactionId is skipped, preventing duplicate imports.
                long? lastTran = 0;
                foreach (var sale in sales)
                {                    
                    if (sale.RecordType == "H")
                    {
                        var count = SalesMainRepository.CheckUniqueRecordType_Scalar(sale.EntityId, sale.TransactionId, sale.RecordType, sale.PollAmount, transaction);
                        if (count > 0) {
                            lastTran = sale.TransactionId;
                        }
                    }

                    if (sale.RecordType == "IV")
                    {
                        // IV rows link to the id returned for the previously inserted row.
                        sale.ParentId = parentId;
                    }

                    if (sale.TransactionId != lastTran)
                    {
                        // parentId is passed by ref and updated with the id of each inserted row.
                        Brinofen.Services.LiveLink.SalesMainService.InsertSalesMainDetail(ref parentId,
                        sale.RecordType, sale.TransactionId, sale.RecordSubType, sale.EntityId, sale.RegisterId,
                        sale.PollDate.ToString(CultureInfo.InvariantCulture), sale.PollCount, sale.PollAmount, sale.ClerkId, sale.ClerkName,
                        sale.CustomerId, 0, sale.PluCodeId, sale.PluCode, sale.SequenceNo, sale.Flag, sale.ApplyTax, sale.ItemTax, sale.PriceLevel,
                        DateTime.Now, sale.SubTypeDescription, sale.PosTransactionId, sale.TransactionVersion, null, sale.ParentId, sale.BusinessDay, 
                        sale.ItemDiscount, null, transaction);

                        if (parentId == null || parentId <= 0)
                        {
                            MxLogger.LogError(MxLogger.LogCategory.LiveLink, "SalesMainService.InsertSalesMainDetail error : return null or invalid value");
                            noError = false;
                            // One failed row marks the whole batch for rollback but the loop
                            // continues with later rows.
                            continue;
                        }
                    }

                    // Records the first id seen for each sequence number; skipped duplicate rows
                    // reuse the last parentId, which may be null and throw here.
                    if (sale.SequenceNo > 0 && !parentIds.ContainsKey(sale.SequenceNo.Value))
                    {
                        parentIds.Add(sale.SequenceNo.Value, parentId.Value);
                    }
                }
            }
            catch (Exception ex)
            {
                MxLogger.LogError(MxLogger.LogCategory.LiveLink, "Exception occurred processing writing sales main to database. Exception: {0} : Trace: {1}", ex.ToString(), ex.StackTrace);
                noError = false;
            }
            finally
            {
                if (transaction != null)
                {
                    if (noError)
                    { 
                        DataHelper.CommitTransaction(transaction);
                    }
                    else 
                    { 
                        DataHelper.RollbackTransaction(transaction); 
                    }
                }
            }
            return noError;
        }
    }
}
