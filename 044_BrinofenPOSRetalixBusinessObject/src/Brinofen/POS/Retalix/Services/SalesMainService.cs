/*
 * Writes a list of sales rows to the database for one entity inside a single SQL transaction. The
 * first row supplies the transaction, register, clerk, customer, poll date and business day values
 * shared by every inserted row, while each row adds its own type, item and amount fields. If any
 * insert fails or throws, the whole batch is rolled back; otherwise it is committed.
 */
using System;
using Brinofen.POS.Retalix.Data;
using Brinofen.POS.Retalix.BusinessObjects;
using System.Data.SqlClient;
using Brinofen.Common.Data;
using RENVATEC.Utilities;

namespace Brinofen.POS.Retalix.Services
{
  public class SalesMainService
  {
    public static bool Insert(SalesMainList sales, int entityID)
    {
      // Nothing to insert, return true
      if (sales == null || sales.Count <= 0)
      {
        return true;
      }

      // Use a transaction to commit or rollback depending on outcome
      SqlTransaction transaction = DataHelper.BeginTransaction();
      bool ok = true;

      try
      {
        // Sanity check - only insert the data if it has not already been inserted, if it has then success anyway
        SalesMain first = sales[0];
        // A count above zero means this transaction version is already stored, so the method
        // returns true and the finally block commits the unchanged transaction.
        if (SalesMainRepository.CheckUniqueVersion_Scalar(
          entityID, 
          first.TransactionID.Value, 
          first.PollDate.Value.ToString("yyyy-MM-dd HH:mm:ss"), 
          first.TransactionVersion.Value,
          first.BusinessDay.Value,
          transaction) > 0)
        {
          return true;
        }

        foreach (SalesMain item in sales)
        {
          long? dispenseType = null;

          // Insert
          if (SalesMainRepository.Insert(
            item.RecordType,
            first.TransactionID.Value,
            item.RecordSubType,
            entityID,
            first.RegisterID.Value,
            first.PollDate.Value,
            item.PollCount,
            item.PollAmount,
            first.ClerkID.Value,
            first.ClerkName,
            first.CustomerID,
            item.PLUCodeID,
            item.PLUCode,
            item.SequenceNo,
            item.Flag,
            item.ApplyTax,
            item.ItemTax,
            item.PriceLevel,
            item.SubTypeDescription,
            first.POSTransactionID.Value,
            first.TransactionVersion.Value,
            dispenseType,
            first.BusinessDay,
            transaction) <= 0
          )
          {
            // The loop keeps going after a failed row, but this flag makes the finally block roll
            // back every row in the batch.
            ok = false;
          }
        }
      }
      catch (Exception ex)
      {
        MxLogger.LogError(MxLogger.LogCategory.File, "Exception occurred writing ticket to database. Exception: {0}", ex.ToString() );
        ok = false;
      }
      finally
      {
        if (transaction != null)
        {
          if (ok)
          {
            DataHelper.CommitTransaction(transaction);
          }
          else
          {
            DataHelper.RollbackTransaction(transaction);
          }
        }
      }

      return ok;
    }
  }
}
