/*
 * Saves one file's parsed punches inside a single transaction. Each punch is first counted against
 * existing rows and inserted only when none match. The batch is committed only if every needed
 * insert returns an id; otherwise everything inserted so far is rolled back.
 */
using Brinofen.POS.TimePunchImport.BusinessObjects;
using Brinofen.POS.TimePunchImport.Data;
using Brinofen.Common.Data;
using System;
using System.Data.SqlClient;

using RENVATEC.Utilities;

namespace Brinofen.POS.TimePunchImport.Services
{
    public class SalesMainService
    {
		public static bool Insert(SalesMainList timePunchRecords)
		{
			// A null or empty list counts as success and opens no transaction.
			if (timePunchRecords == null || timePunchRecords.Count <= 0) return true;

			SqlTransaction transaction = DataHelper.BeginTransaction();
			bool success = true;

			try
			{
				foreach (SalesMain timePunch in timePunchRecords)
				{
					// The count runs in the same transaction, so rows already inserted from this
					// batch are visible to it.
					if (SalesMainRepository.CheckUniqueRecordType_Scalar(timePunch.EntityId, timePunch.PollDate, timePunch.ClerkId, timePunch.RecordSubType, transaction) <= 0)
					{
						long timePunchId = SalesMainRepository.Insert(timePunch.RecordType, timePunch.RecordSubType, timePunch.EntityId, timePunch.PollDate, timePunch.ClerkId, transaction);
						// An id of 0 means the insert swallowed an error. The loop stops, and the
						// finally block rolls back all rows inserted so far.
						if (timePunchId <= 0)
						{
							success = false;
							break;
						}
					}
				}
			}
			catch (Exception ex)
			{
				MxLogger.LogError(MxLogger.LogCategory.TimePunchImport, "Exception occurred processing writing TimePunchImport record to database. Exception: {0}", ex.ToString());
				success = false;
				// success is cleared before the rethrow so the finally block rolls back.
				// ProcessFile calls this method outside its try, so the exception reaches Process,
				// which archives the file under "Errors".
				throw;
			}
			finally
			{
				if (transaction != null)
				{
					if (success)
					{
						DataHelper.CommitTransaction(transaction);
					}
					else
					{
						DataHelper.RollbackTransaction(transaction);
					}
				}
			}

			return success;
		}
    }
}
