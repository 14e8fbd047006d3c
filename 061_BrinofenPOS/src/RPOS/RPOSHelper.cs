/*
 * Helpers for writing sales records. GetServiceFlag maps a destination ID to a SalesServiceType
 * using the configured mapping string. GetUserName resolves a cashier name, with a placeholder
 * when no user is found. Submit writes a SalesList inside one SqlTransaction, then sleeps for
 * RPOSDBProcessDelay and pumps pending window messages.
 */
using System;
using System.Data.SqlClient;
using Brinofen.BusinessObjects.LiveLink;
using Brinofen.Common.Data;
using Brinofen.Services.LiveLink;
using Brinofen.POS.Common;
using System.Threading;
using RENVATEC.Utilities;
using System.Windows.Forms;

namespace Brinofen.POS.RPOS
{
  public static class RPOSHelper
  {
    /// <summary>
    /// Walks the mapping pairs in order and returns the first whose number side equals
    /// destinationID, ignoring case. Entries without exactly one '=' are skipped. A name that is
    /// not a SalesServiceType member throws inside the try; that case is absorbed as AllNotUsed and
    /// the loop moves on. If nothing matches, the result is AllNotUsed. Example with the fallback:
    /// "4" matches DriveThru=4 and returns DriveThru.
    /// </summary>
    public static SalesServiceType GetServiceFlag(string destinationID)
    {
      SalesServiceType serviceFlag = SalesServiceType.AllNotUsed;
      foreach (string map in RPOSConfiguration.RPOSServiceTypeMappings.Split(';'))
      {
        string[] valuepair = map.Split(new char[] { '=' });
        if (valuepair.Length == 2)
        {
          try
          {
            if (string.Compare(destinationID, valuepair[1], StringComparison.OrdinalIgnoreCase) == 0)
            {
              serviceFlag = (SalesServiceType)Enum.Parse(typeof(SalesServiceType), valuepair[0], true);
              break;
            }
          }
          catch (Exception)
          { serviceFlag = SalesServiceType.AllNotUsed; }
        }
      }
      return serviceFlag;
    }

    /// <summary>
    /// When no local user has this POS id, returns a placeholder built from the id, e.g. "New
    /// Cashier 17".
    /// </summary>
    public static string GetUserName(string userID)
    {
      Users user = LocalUserService.GetUserByPosid(userID);

      if (user != null)
        return user.FullName;
      else
        return "New Cashier " + userID;
    }

    public static void Submit(SalesList transactionRecords)
    {
      bool success = true;
      SqlTransaction transaction = null;

      // A null or empty list skips the database entirely, but still reaches Application.DoEvents.
      if (transactionRecords != null && transactionRecords.Count > 0)
      {
        try
        {
          transaction = DataHelper.BeginTransaction();
          SalesMainService.InsertSalesMain(transactionRecords, transaction);

          // Runs after the insert and on the same transaction as UpdateParentId, so a failure in
          // either step is rolled back together.
          transactionRecords.UpdateParentId();
          SalesMainService.UpdateParentId(transactionRecords, transaction);
        }
        catch (Exception ex)
        {
          POSHelper.OnError(transactionRecords.EntityID, "Transaction Process Error", string.Format("Transaction {0} Process Error. Exception: {1}", transactionRecords.TransactionID, ex), string.Empty);
          success = false;
        }
        finally
        {
          // On failure, the rollback happens only after the catch has reported the error. The
          // thrown MxException then leaves the method, so neither the delay nor DoEvents runs.
          if (success)
            DataHelper.CommitTransaction(transaction);
          else
          {
            DataHelper.RollbackTransaction(transaction);
            throw new MxException("Failed to submit SQL transaction. Critical error!");
          }
        }
        Thread.Sleep(RPOSConfiguration.RPOSDBProcessDelay);
      }
      // Processes queued window messages before returning.
      Application.DoEvents();
    }
  }
}
