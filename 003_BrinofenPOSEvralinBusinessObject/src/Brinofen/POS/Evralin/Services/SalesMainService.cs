/*
 * Turns polled POS data (day-open events, orders, clock records and drawer events) into
 * tbSalesMain rows and stores them in batches, one database transaction per batch. Each public
 * Insert overload converts its input into SalesMainList batches and passes every batch to the
 * private Insert. That method skips a batch already stored, writes its rows in order and commits
 * only when every row got an id. Failures are logged and folded into a false result instead of
 * being thrown, and later items are still processed. Application.DoEvents runs between batches so
 * the Windows Forms message queue is serviced during long polls.
 */
using Brinofen.Common.Data;
using Brinofen.POS.Evralin.BusinessObjects;
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using Brinofen.POS.Evralin.Data;
using RENVATEC.Utilities;
using System.Windows.Forms;

namespace Brinofen.POS.Evralin.Services
{
    public class SalesMainService
    {
        /// <summary>
        /// Writes the start-of-day pair, an 'H' header row and an 'F' StartOfBusiness row, both
        /// dated at the cache's first event time. Returns true without writing anything when there
        /// is no cache or no first event. Returns false only when an exception is logged here or
        /// the batch insert fails.
        /// </summary>
        public static bool InsertDayOpen(EvralinDataCache cache, DateTime businessDay, int entityID)
        {
            bool result = true;

            try
            {
                //make sure there are events in the cache
                if (cache == null || cache.FirstEventTime == null)
                {
                    return true;
                }

                // The business day's yyyyMMdd digits are negated into a key that is the same on
                // every run for that day. Day-open rows therefore carry negative keys, and a rerun
                // for the same day can match the rows already stored.
                long poskey = long.Parse(businessDay.ToString("yyyyMMdd")) * -1;

                SalesMainList salesList = new SalesMainList();
                // The header must be added first, because the private Insert takes the first row
                // as the header. That row drives the duplicate check, and its shared fields are
                // copied onto every row.
                salesList.Add(new SalesMain(
                    null,
                    "H",
                    poskey,
                    string.Empty,
                    entityID,
                    0,
                    cache.FirstEventTime.Value,
                    0,
                    0,
                    0,
                    string.Empty,
                    string.Empty,
                    0,
                    0,
                    string.Empty,
                    0,
                    0,
                    0,
                    0,
                    string.Empty,
                    null,
                    string.Empty,
                    poskey,
                    0,
                    null,
                    businessDay));
                salesList.Add(new SalesMain(
                    null,
                    "F",
                    poskey,
                    "StartOfBusiness",
                    entityID,
                    0,
                    cache.FirstEventTime.Value,
                    0,
                    0,
                    0,
                    string.Empty,
                    string.Empty,
                    0,
                    0,
                    businessDay.ToString("yyyy-MM-dd"),
                    0,
                    0,
                    0,
                    0,
                    string.Empty,
                    null,
                    "StartOfBusiness",
                    poskey,
                    0,
                    null,
                    businessDay));

                // Both rows form one batch, so they are committed or rolled back together.
                result = Insert(salesList);

                Application.DoEvents();
            }
            catch (Exception ex)
            {
                MxLogger.LogError(MxLogger.LogCategory.Polling, "Exception occurred processing day open (Business Day:{0:yyyy-MM-dd}). Exception: {1}", businessDay, ex.ToString());

                result = false;
            }

            return result;
        }

        /// <summary>
        /// Each order becomes its own batch and so its own transaction.
        /// </summary>
        public static bool Insert(OrderList orders, int entityID)
        {
            bool result = true;
            
            foreach (Order o in orders)
            {
                try
                {
                    // Later orders are still inserted after a failure, and result stays false
                    // once any order fails. Conversion errors are still logged.
                    result = Insert(o.ToSalesMain(entityID)) && result;

                    Application.DoEvents();
                }
                catch (Exception ex)
                {
                    MxLogger.LogError(MxLogger.LogCategory.Polling, "Exception occurred processing order (Order Number:{0}). Exception: {1}", o.ordernum, ex.ToString());

                    result = false;
                }
            }

            return result;
        }

        /// <summary>
        /// Every row produced for a clock record is wrapped in a single-row list, so each row is
        /// checked for duplicates and committed on its own. An exception partway through one record
        /// skips that record's remaining rows but not later records.
        /// </summary>
        public static bool Insert(ClockRecordList clockRecords, int entityID, DateTime businessDate)
        {
            bool result = true;

            foreach (ClockRecord clock in clockRecords)
            {
                try
                {
                    foreach (SalesMain sales in clock.ToSalesMain(entityID, businessDate))
                    {
                        SalesMainList salesList = new SalesMainList();
                        salesList.Add(sales);

                        result = Insert(salesList) && result;

                        Application.DoEvents();
                    }
                }
                catch (Exception ex)
                {
                    MxLogger.LogError(MxLogger.LogCategory.Polling, "Exception occurred processing clock record (Business Day:{0:yyyy-MM-dd}). Exception: {1}", businessDate, ex.ToString());

                    result = false;
                }
            }

            return result;
        }

        /// <summary>
        /// A drawer event can yield several lists, and each list is inserted as a separate batch
        /// and transaction. An exception for one drawer stops its remaining lists but not later
        /// drawers.
        /// </summary>
        public static bool Insert(DrawerList drawerEvents, int entityID)
        {
            bool result = true;

            foreach (Drawer drawer in drawerEvents)
            {
                try
                {
                    foreach (SalesMainList list in drawer.ToSalesMain(entityID).Values)
                    {
                        result = Insert(list) && result;
                    }

                    Application.DoEvents();
                }
                catch (Exception ex)
                {
                    MxLogger.LogError(MxLogger.LogCategory.Polling, "Exception occurred processing drawer event (Drawer Number:{0}). Exception: {1}", drawer.drawernum, ex.ToString());

                    result = false;
                }
            }

            return result;
        }

        /// <summary>
        /// Writes one batch in a single transaction after checking whether it is already stored.
        /// The first row is the header: its RecordType picks the check, and its transaction,
        /// entity, register, poll date, clerk, customer, POS transaction, version and business day
        /// are written onto every row. Null or empty input succeeds without touching the database.
        /// </summary>
        static bool Insert(SalesMainList sales)
        {
            if (sales == null || sales.Count <= 0)
            {
                return true;
            }

            // If this yields null, each repository call below runs on its own connection and
            // nothing is committed or rolled back here.
            SqlTransaction transaction = DataHelper.BeginTransaction();
            bool result = true;

            try
            {
                //first, make sure we haven't already processed this poll
                SalesMain header = sales[0];

                // A duplicate found by either check returns true from inside try. The finally
                // block still runs and commits the transaction, which holds no writes from this
                // call.
                if (header.RecordType == "T")
                {
                    if (SalesMainRepository.CheckUniqueRecordType_Scalar(
                        header.EntityID.Value,
                        header.PollDate.Value,
                        header.ClerkID.Value,
                        header.RecordSubType,
                        header.BusinessDay.Value,
                        transaction) > 0)
                    {
                        //this transaction has already been processed, just return success
                        return true;
                    }
                }
                else if (SalesMainRepository.CheckUniqueVersion_Scalar(
                    header.EntityID.Value,
                    header.TransactionID.Value,
                    header.PollDate.Value,
                    header.TransactionVersion.Value,
                    header.BusinessDay.Value,
                    transaction) > 0)
                {
                    //this version of the transaction has already been processed, just return success
                    return true;
                }

                //holds the sequence numbers to tbSalesMain ids so we can populate parent ids
                Dictionary<int, long> seqNos = new Dictionary<int, long>();

                // seqNos maps each inserted row's SequenceNo to the id it received, so a later row
                // whose ParentId names that number gets the real database id. Parents must come
                // before their children in the list; a ParentId with no earlier match is passed on
                // as null.
                foreach(SalesMain s in sales)
                {
                    long? parentId = null;
                    if (s.ParentId != null)
                    {
                        //check to see if we have a matching sequence no returned from tbSalesMain
                        //to use as the parent id.  If not, we will get a database error later when we
                        //attempt to insert
                        if (seqNos.ContainsKey((int)s.ParentId.Value))
                        {
                            parentId = seqNos[(int)s.ParentId.Value];
                        }
                    }

                    // Row-specific values come from s and shared values come from header. A null
                    // in any header field read with .Value throws, and the catch then rolls the
                    // batch back.
                    long id = SalesMainRepository.Insert(
                        s.RecordType,
                        header.TransactionID.Value,
                        s.RecordSubType,
                        header.EntityID.Value,
                        header.RegisterID.Value,
                        header.PollDate.Value,
                        s.PollCount,
                        s.PollAmount,
                        header.ClerkID.Value,
                        header.ClerkName,
                        header.CustomerID,
                        s.PLUCodeID,
                        s.PLUCode,
                        s.SequenceNo,
                        s.Flag,
                        s.ApplyTax,
                        s.ItemTax,
                        s.PriceLevel,
                        s.SubTypeDescription,
                        header.POSTransactionID.Value,
                        header.TransactionVersion.Value,                        
                        parentId,
                        header.BusinessDay,
                        transaction);

                    // An id of 0 or less marks the batch failed, but later rows are still
                    // attempted and the whole batch is rolled back in finally. Only the first row
                    // with a given positive SequenceNo is recorded, so rows numbered 0 or below
                    // cannot serve as parents.
                    if (id <= 0)
                    {
                        result = false;
                    }
                    else if (s.SequenceNo > 0 && !seqNos.ContainsKey(s.SequenceNo))
                    {
                        seqNos.Add(s.SequenceNo, id);
                    }
                }
            }
            catch (Exception ex)
            {
                // Any exception that reaches here, including one the repository rethrew, is logged
                // and causes a rollback.
                MxLogger.LogError(MxLogger.LogCategory.Polling, "Exception occurred processing writing order to database. Exception: {0}", ex.ToString());

                result = false;
            }
            finally
            {
                if (transaction != null)
                {
                    // Commits only when every row succeeded, so a batch is stored whole or not at
                    // all.
                    if (result)
                    {
                        DataHelper.CommitTransaction(transaction);
                    }
                    else
                    {
                        DataHelper.RollbackTransaction(transaction);
                    }
                }
            }

            return result;
        }
    }
}
