using System;
using System.Data;
using System.Data.SqlClient;
using Brinofen.Common.Data;

namespace Brinofen.POS.Retalix.Data
{
  /// <summary>
  /// tbSalesMain access for the Retalix import, inside the caller's transaction.
  /// </summary>
  public class SalesMainRepository
  {
    /// <summary>
    /// Counts the header rows already stored for this transaction version; PollDate is compared as the
    /// "yyyy-MM-dd HH:mm:ss" text Insert stores.
    /// </summary>
    public static int CheckUniqueVersion_Scalar(long entityId, long transactionId, string pollDate, long transactionVersion, DateTime businessDay, SqlTransaction transaction)
    {
      IDbCommand command = DataHelper.CreateCommand(@"SELECT COUNT(*) FROM tbSalesMain
WHERE EntityID=@EntityID AND TransactionID=@TransactionID AND PollDate=@PollDate
AND TransactionVersion=@TransactionVersion AND BusinessDay=@BusinessDay AND RecordType='H'", transaction.Connection, CommandType.Text, transaction);
      command.Parameters.Add(DataHelper.CreateParameter("@EntityID", SqlDbType.Int, DataHelper.ParameterDbValue(entityId)));
      command.Parameters.Add(DataHelper.CreateParameter("@TransactionID", SqlDbType.BigInt, DataHelper.ParameterDbValue(transactionId)));
      command.Parameters.Add(DataHelper.CreateParameter("@PollDate", SqlDbType.NVarChar, DataHelper.ParameterDbValue(pollDate)));
      command.Parameters.Add(DataHelper.CreateParameter("@TransactionVersion", SqlDbType.Int, DataHelper.ParameterDbValue(transactionVersion)));
      command.Parameters.Add(DataHelper.CreateParameter("@BusinessDay", SqlDbType.DateTime, DataHelper.ParameterDbValue(businessDay)));
      return Convert.ToInt32(command.ExecuteScalar());
    }

    /// <summary>
    /// Writes one row through the LiveLink data layer; returns the new SalesMainID, 0 when nothing was written.
    /// </summary>
    public static long Insert(string recordType, long transactionID, string recordSubType, int entityID, int registerID,
      DateTime pollDate, double pollCount, decimal pollAmount, int clerkID, string clerkName, string customerID,
      long pluCodeID, string pluCode, int sequenceNo, int flag, int applyTax, decimal? itemTax, string priceLevel,
      string subTypeDescription, long posTransactionID, int transactionVersion, long? parentId, DateTime? businessDay,
      SqlTransaction transaction)
    {
      long? id;
      Brinofen.Data.LiveLink.SalesMainRepository.InsertSalesMain(out id, recordType, transactionID, recordSubType, entityID,
        registerID, pollDate.ToString("yyyy-MM-dd HH:mm:ss"), pollCount, pollAmount, clerkID, clerkName, customerID, 0,
        pluCodeID, pluCode, sequenceNo, flag, applyTax, itemTax, priceLevel, DateTime.Now, subTypeDescription,
        posTransactionID, transactionVersion, parentId, businessDay, null, null, null, transaction);
      return id ?? 0;
    }
  }
}
