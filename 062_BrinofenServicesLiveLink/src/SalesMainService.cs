/*
 * Reads and writes tbSalesMain rows as Sales objects for the LiveLink imports. Insert writes a
 * list in order through InsertRecord, which stores each new SalesMainID back on its Sales object
 * so that later records in the list can point to it as their parent.
 * ReversePreviousTransactionOnTransactionTimeChange compares a check read again from the POS with
 * its last stored header and picks the version to write it under. The existence checks and
 * single-row reads pass their data readers to HasRow and ReadOne, which dispose them. The class
 * holds no state; the only shared context is the IDbTransaction a caller passes through.
 */
namespace Brinofen.Services.LiveLink
{
    using System;
    using System.Collections.Generic;
    using System.Data;
    using System.Data.SqlTypes;
    using System.Globalization;

    using Brinofen.BusinessObjects.LiveLink;
    using Brinofen.Common.Data;
    using Brinofen.Data.LiveLink;
    using RENVATEC.Utilities;

    /// <summary>
    /// The imports' access to tbSalesMain. Calls that take a transaction leave its commit to the
    /// caller; without one each call runs on its own connection.
    /// </summary>
    public static class SalesMainService
    {
        #region Insert

        /// <summary>
        /// Writes one transaction's records, sales[0] being its header. checkExists skips the list
        /// (and counts as success) when that header's transaction version is already stored.
        /// mapParentIds reads each ParentId as the SequenceNo of a parent earlier in the list and
        /// writes that parent's new id; otherwise ParentId is written as it is. markReadyToSync
        /// writes every record with Synced 0; otherwise each keeps its own. Without a caller's
        /// transaction, useTransaction writes the list all or nothing. Returns false when a record
        /// failed; errors are logged, not thrown.
        /// </summary>
        public static bool Insert(List<Sales> sales, bool checkExists = true, bool mapParentIds = true, bool markReadyToSync = false, bool useTransaction = true, IDbTransaction transaction = null)
        {
            // A null or empty list counts as success and returns before any transaction is begun,
            // so nothing is opened or left to commit.
            if (sales == null || sales.Count == 0)
                return true;

            // The header is taken before the try so the catch can log its transaction id and
            // entity.
            Sales header = sales[0];
            // ownTransaction is set only when this method begins the transaction, and only that
            // transaction is committed or rolled back in finally. A caller's transaction is never
            // finished here.
            IDbTransaction ownTransaction = transaction == null && useTransaction ? DataHelper.BeginTransaction() : null;
            // dbTransaction is null when no transaction was given and useTransaction is false. In
            // that case nothing here rolls back records that were already written if a later one
            // fails.
            IDbTransaction dbTransaction = transaction ?? ownTransaction;
            bool result = true;
            try
            {
                // A stored version returns true from inside the try. result is still true at that
                // point, so finally commits an own transaction that wrote nothing.
                if (checkExists && CheckTransactionExists(header.EntityID, header.BusinessDay, header.RegisterID, header.TransactionID, header.TransactionVersion, dbTransaction))
                    return true;

                // Maps each written record's SequenceNo to its new SalesMainID. A parent is found
                // only if it was inserted earlier in this loop, so parents must come before their
                // children. Example: the header with SequenceNo 1 gets id 5012, so an item with
                // ParentId 1 is written with 5012.
                var idsBySequenceNo = new Dictionary<long, long>();
                foreach (Sales record in sales)
                {
                    long parentId;
                    if (mapParentIds)
                        record.ParentId = idsBySequenceNo.TryGetValue(record.ParentId, out parentId) ? parentId : 0;
                    if (markReadyToSync)
                        record.Synced = 0;

                    // A failed record does not stop the loop, so later records are still tried.
                    // The failed record never enters the map, so any child that names it gets
                    // ParentId 0. A false result rolls back an own transaction.
                    if (InsertRecord(record, dbTransaction) <= 0)
                        result = false;
                    else if (record.SequenceNo > 0 && !idsBySequenceNo.ContainsKey(record.SequenceNo))
                        idsBySequenceNo.Add(record.SequenceNo, record.SalesMainID);
                }
            }
            catch (Exception ex)
            {
                // The exception is swallowed. Setting result to false makes finally roll back an
                // own transaction, while a caller's transaction is left for the caller to end.
                MxLogger.LogError(MxLogger.LogCategory.LiveLink, "Exception occurred inserting transaction {0} (Entity:{1}, Business Day:{2:yyyy-MM-dd}). Exception: {3}", header.TransactionID, header.EntityID, header.BusinessDay, ex.ToString());
                result = false;
            }
            finally
            {
                if (ownTransaction != null)
                {
                    if (result)
                        DataHelper.CommitTransaction(ownTransaction);
                    else
                        DataHelper.RollbackTransaction(ownTransaction);
                }
            }
            return result;
        }

        /// <summary>
        /// Inserts every record as it is and gives each its new SalesMainID. Errors are thrown, for
        /// the caller to roll back.
        /// </summary>
        public static void InsertSalesMain(IEnumerable<Sales> sales, IDbTransaction transaction)
        {
            // Records are written in order with their ParentId and Synced left as they are. The
            // first failure throws, and records written before it have already had their
            // SalesMainID set.
            foreach (Sales record in sales)
            {
                if (InsertRecord(record, transaction) <= 0)
                    throw new MxException(string.Format("Failed to insert {0}/{1} record of transaction {2}.", record.RecordType, record.RecordSubType, record.TransactionID));
            }
        }

        /// <summary>
        /// Writes without a transaction. salesMainID receives the new id, or null when no row was
        /// written.
        /// </summary>
        public static int InsertSalesMain(ref long? salesMainID, Sales sales)
        {
            int rows = InsertRecord(sales, null);
            salesMainID = rows > 0 ? sales.SalesMainID : (long?)null;
            return rows;
        }

        /// <summary>
        /// The arguments pass straight to the repository. Note that the repository takes syncToken
        /// after itemDiscount, not in this method's own order.
        /// </summary>
        public static int InsertSalesMainDetail(ref long? salesMainID, string recordType, long? transactionID, string recordSubType, int? entityID, int? registerID, string pollDate, double? pollCount, decimal? pollAmount, int? clerkID, string clerkName, string customerID, int? synced, long? pLUCodeID, string pLUCode, int? sequenceNo, int? flag, int? applyTax, decimal? itemTax, string priceLevel, DateTime? dateAdded, string subTypeDescription, long? pOSTransactionID, int? transactionVersion, string syncToken, long? parentId, DateTime? businessDay, decimal? itemDiscount, SqlXml additionalInfo, IDbTransaction transaction)
        {
            return SalesMainRepository.InsertSalesMain(out salesMainID, recordType, transactionID, recordSubType, entityID, registerID, pollDate, pollCount, pollAmount, clerkID, clerkName, customerID, synced, pLUCodeID, pLUCode, sequenceNo, flag, applyTax, itemTax, priceLevel, dateAdded, subTypeDescription, pOSTransactionID, transactionVersion, parentId, businessDay, itemDiscount, syncToken, additionalInfo, transaction);
        }

        /// <summary>
        /// Writes the header, then the details as its children, in one transaction.
        /// </summary>
        public static bool InsertSalesCompris(Sales header, SalesList detail)
        {
            // Unlike Insert, this always begins and finishes its own transaction and cannot join a
            // caller's.
            IDbTransaction transaction = DataHelper.BeginTransaction();
            bool result = false;
            try
            {
                long headerID;
                SalesMain.InsertHeaderCompris(header.TransactionID, header.RecordSubType, header.EntityID, header.RegisterID, header.PollDate, header.PollCount, header.PollAmount, header.ClerkID, header.ClerkName, header.CustomerID, header.PLUCodeID, header.PLUCode, header.SequenceNo, header.Flag, header.ApplyTax, header.ItemTax, header.SubTypeDescription, header.POSTransactionID, header.ParentId, header.BusinessDay, header.TransactionVersion, header.Synced, out headerID, transaction);
                // A header id of 0 or less skips every detail and leads to a rollback.
                result = headerID > 0;
                if (result)
                {
                    header.SalesMainID = headerID;
                    foreach (Sales record in detail)
                    {
                        // Each detail's own ParentId is overwritten, so every detail becomes a
                        // direct child of the header.
                        record.ParentId = headerID;
                        // Once one detail fails, the && short-circuits and the remaining details
                        // are not inserted at all.
                        result = result && InsertRecord(record, transaction) > 0;
                    }
                }
            }
            catch (Exception ex)
            {
                MxLogger.LogError(MxLogger.LogCategory.LiveLink, "Exception occurred inserting transaction {0}. Exception: {1}", header.TransactionID, ex.ToString());
                result = false;
            }
            finally
            {
                // The exception path reaches here with result false, so it rolls back as well.
                if (result)
                    DataHelper.CommitTransaction(transaction);
                else
                    DataHelper.RollbackTransaction(transaction);
            }
            return result;
        }

        /// <summary>
        /// Stores an alert for the server as a header with one ALERT record carrying the title and
        /// the detail.
        /// </summary>
        public static bool InsertAlertMessage(int entityId, AlertRecordSubType alertType, string title, string detail)
        {
            // The same instant supplies the poll date, DateAdded, the business day and, as Ticks,
            // both transaction ids. The invariant "yyyy-MM-dd HH:mm:ss" text can be parsed back by
            // ToDateTime.
            DateTime now = DateTime.Now;
            string pollDate = now.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture);
            var header = new Sales(0, Sales.GetRecordType(SalesRecordType.Header), now.Ticks, Sales.GetRecordType(SalesRecordType.Alert), entityId, 0, pollDate, 1, 0, 0, string.Empty, string.Empty, 0, 0, string.Empty, 0, 0, 0, 0, string.Empty, now, string.Empty, now.Ticks, 0, null, 0, now.Date);
            var alert = new Sales(header)
            {
                RecordType = Sales.GetRecordType(SalesRecordType.Alert),
                RecordSubType = Sales.GetRecordType(alertType),
                PLUCode = Truncate(title),
                SubTypeDescription = Truncate(detail),
                SequenceNo = 1
            };
            // No existence check is made and ParentId is written as it is. Both records are
            // written with Synced 0, and under the default useTransaction the pair is stored
            // together or not at all.
            return Insert(new List<Sales> { header, alert }, false, false, true);
        }

        #endregion

        #region Versions and reversals

        /// <summary>
        /// The highest stored version of the transaction, or -1 when none is stored.
        /// </summary>
        public static int GetLastTransactionVersion(int entityID, DateTime businessDay, int registerID, long transactionID, IDbTransaction transaction)
        {
            Sales header = GetLastTransactionHeader(entityID, businessDay, registerID, transactionID, transaction);
            // -1 keeps "nothing stored" apart from a stored version 0.
            return header == null ? -1 : header.TransactionVersion;
        }

        public static Sales GetLastTransactionHeader(int entityID, DateTime businessDay, int registerID, long transactionID, IDbTransaction transaction)
        {
            return ReadOne(SalesMain.GetLastTransactionVserion_Reader(entityID, businessDay, registerID, transactionID, transaction));
        }

        /// <summary>
        /// Decides whether a check read again from the POS is new. The stored header of its last
        /// version is compared with the time, amount and clerk given: unchanged gives false.
        /// Otherwise the last version is reversed unless it already is a reversal (its header count
        /// is negative), and transactionVersion is set to the version the check is to be written
        /// under (0 for a check not stored yet). Zero amounts for a reversed check give false.
        /// </summary>
        public static bool ReversePreviousTransactionOnTransactionTimeChange(int entityID, DateTime businessDay, int registerID, long transactionID, DateTime transactionTime, decimal salesAmount, decimal tipsAmount, string paymentTypes, long clerkID, bool dayCloseEncountered, ref int transactionVersion)
        {
            // The last header is read outside any transaction.
            Sales header = GetLastTransactionHeader(entityID, businessDay, registerID, transactionID, null);
            if (header == null)
            {
                // A check with no stored header is new and starts at version 0.
                transactionVersion = 0;
                return true;
            }

            // A negative header count marks the stored last version as a reversal.
            bool reversed = header.PollCount < 0;
            // A check whose last version is already reversed and that now has no sales, no tips
            // and no payment types has nothing to write.
            if (reversed && salesAmount == 0 && tipsAmount == 0 && string.IsNullOrEmpty(paymentTypes))
                return false;
            // The check is unchanged only when the time, the amount and the clerk all match. A
            // PollDate that fails to parse becomes null, which never equals transactionTime, so
            // the check is then treated as changed.
            if (!reversed && ToDateTime(header.PollDate) == transactionTime && header.PollAmount == salesAmount && header.ClerkID == clerkID)
                return false;

            if (!reversed)
            {
                // The stored version is negated using the header's RegisterID rather than the
                // registerID argument. The new version skips a number: stored 3 gives 5.
                SalesMain.NegateLastTransaction(entityID, businessDay, header.RegisterID, transactionID, header.TransactionVersion);
                transactionVersion = header.TransactionVersion + 2;
            }
            else
            {
                // When the last version is already a reversal, the next number is used: stored 4
                // gives 5.
                transactionVersion = header.TransactionVersion + 1;
            }
            return true;
        }

        public static int ReverseArchivedTransactionVersionPettyCashTransactions(int entityID, DateTime businessDay)
        {
            return SalesMain.ReverseArchivedTransactionVersionPettyCashTransactions(entityID, businessDay);
        }

        #endregion

        #region Existence checks

        public static bool CheckExists(int entityID, DateTime businessDay, string recordType, string recordSubType)
        {
            return HasRow(SalesMain.CheckExists_Reader(entityID, businessDay, recordType, recordSubType));
        }

        public static bool CheckExists(int entityID, string pollDate, long transactionID, string recordType, string recordSubType)
        {
            return HasRow(SalesMain.CheckExists_Reader(entityID, pollDate, transactionID, recordType, recordSubType));
        }

        /// <summary>
        /// Same check as CheckTransactionExists for one version, run without a transaction.
        /// </summary>
        public static bool CheckExists(int entityID, DateTime businessDay, int registerID, long transactionID, int transactionVersion)
        {
            return CheckTransactionExists(entityID, businessDay, registerID, transactionID, transactionVersion, null);
        }

        public static bool CheckExists(DateTime businessDay, string recordType, string recordSubType, int registerID, int clerkID, long pLUCodeID, string pLUCode)
        {
            return HasRow(SalesMain.CheckExists_Reader(businessDay, recordType, recordSubType, registerID, clerkID, pLUCodeID, pLUCode));
        }

        public static bool CheckExistsForEmployee(int entityID, long transactionID, long clerkID, DateTime businessDay)
        {
            return HasRow(SalesMain.CheckExistsForEmployee_Reader(entityID, businessDay, transactionID, clerkID));
        }

        /// <summary>
        /// True when any version of the transaction is stored.
        /// </summary>
        public static bool CheckTransactionExists(int entityID, DateTime businessDay, int registerID, long transactionID)
        {
            // Matches any version, unlike the overload below, which needs the exact
            // transactionVersion.
            return HasRow(SalesMainRepository.GetRecordByTransaction_Reader(entityID, businessDay, registerID, transactionID));
        }

        public static bool CheckTransactionExists(int entityID, DateTime businessDay, int registerID, long transactionID, int transactionVersion, IDbTransaction transaction = null)
        {
            return HasRow(SalesMain.CheckExists_Reader(entityID, businessDay, registerID, transactionID, transactionVersion, transaction));
        }

        public static bool CheckTransactionExists(int entityID, string pollDate, long transactionID, string recordType, string recordSubType, int transactionVersion, IDbTransaction transaction)
        {
            // Matches by record type and subtype as well as version, so it finds that one kind of
            // record rather than the whole transaction.
            return HasRow(SalesMain.GetRecordByRecordType_Reader(entityID, pollDate, transactionID, recordType, recordSubType, transactionVersion, transaction));
        }

        #endregion

        #region Records

        public static SalesList GetTransactionRecords(int entityID, DateTime businessDay, int registerID, long transactionID)
        {
            return new SalesList(SalesMain.GetSales_Reader(entityID, businessDay, registerID, transactionID));
        }

        public static SalesList GetTransactionRecords(int entityID, DateTime businessDay, int registerID, long transactionID, int transactionVersion, IDbTransaction transaction = null)
        {
            return new SalesList(SalesMain.GetSales_Reader(entityID, businessDay, registerID, transactionID, transactionVersion, transaction));
        }

        /// <summary>
        /// Returns the count that DeleteTransaction reports for that single version.
        /// </summary>
        public static int DeleteTransactionRecords(int entityID, DateTime businessDay, int registerID, long transactionID, int transactionVersion, IDbTransaction transaction = null)
        {
            return SalesMain.DeleteTransaction(entityID, businessDay, registerID, transactionID, transactionVersion, transaction);
        }

        public static Sales GetRecordBySequenceNo(int entityID, DateTime businessDay, int registerID, long transactionID, int sequenceNo, IDbTransaction transaction)
        {
            return ReadOne(SalesMain.GetRecordBySequenceNo_Reader(entityID, businessDay, registerID, transactionID, sequenceNo, transaction));
        }

        public static Sales GetRecordByTransaction(int entityID, DateTime businessDay, int registerID, long transactionID, IDbTransaction transaction = null)
        {
            return ReadOne(SalesMainRepository.GetRecordByTransaction_Reader(entityID, businessDay, registerID, transactionID, transaction));
        }

        public static Sales GetRecordByClerkPLU(int entityID, DateTime businessDay, long clerkID, string recordType, string recordSubType, long pLUCodeID, string pLUCode, IDbTransaction transaction = null)
        {
            return ReadOne(SalesMain.GetRecordByClerkPLU_Reader(entityID, businessDay, clerkID, recordType, recordSubType, pLUCodeID, pLUCode, transaction));
        }

        public static SalesList GetRegularSalesHeaderRecords(int entityID, DateTime businessDay, IDbTransaction transaction)
        {
            return new SalesList(SalesMain.GetRegularSalesHeaderRecords_Reader(entityID, businessDay, transaction));
        }

        public static SalesList GetDayCloseByBusinessDay(int entityID, DateTime businessDay)
        {
            return new SalesList(SalesMain.GetDayCloseByBusinessDay_Reader(entityID, businessDay));
        }

        public static SalesList GetDayCloseBySynced(int entityID, int synced)
        {
            return new SalesList(SalesMain.GetDayCloseBySynced_Reader(entityID, synced));
        }

        public static SalesList ListDuplicateTransactions()
        {
            return new SalesList(SalesMain.ListDuplicateTransactions_Reader());
        }

        public static Checksum GetChecksumByBusinessDate(DateTime businessDay)
        {
            using (IDataReader reader = SalesMain.GetChecksumByBusinessDate_Reader(businessDay))
            {
                // Only the first row becomes a Checksum. The result is null when there is no
                // reader or no row, and the using disposes the reader in every case.
                return reader != null && reader.Read() ? new Checksum(reader, false) : null;
            }
        }

        public static ClerkInfoList GetCurrentCashierInformation(string subTypeDescription)
        {
            return new ClerkInfoList(SalesMainRepository.GetCurrentCashierInformation_Reader(subTypeDescription));
        }

        public static void UpdateParentId(IEnumerable<Sales> sales, IDbTransaction transaction)
        {
            foreach (Sales record in sales)
            {
                // Records with a ParentId of 0 or less are skipped, so their stored parent is not
                // changed.
                if (record.ParentId > 0)
                    SalesMain.UpdateParentId(record.SalesMainID, record.ParentId, transaction);
            }
        }

        public static int UpdateParentId(long salesMainID, long? parentId, IDbTransaction transaction)
        {
            // A null parentId writes nothing and reports 0 rows.
            return parentId.HasValue ? SalesMain.UpdateParentId(salesMainID, parentId.Value, transaction) : 0;
        }

        /// <summary>
        /// Sets the transaction version's Synced to synced, or, with newSynced given, moves it from
        /// synced to newSynced.
        /// </summary>
        public static int SetTransactionsSyncedStatus(int entityID, DateTime businessDay, string pollDate, long transactionID, int transactionVersion, int synced, int? newSynced)
        {
            // With newSynced given, the call passes both values so that only rows currently at
            // synced are moved; otherwise synced is written directly.
            return newSynced.HasValue
                ? SalesMain.SetTransactionsSyncedStatus(entityID, businessDay, transactionID, transactionVersion, pollDate, synced, newSynced.Value)
                : SalesMain.SetTransactionsSyncedStatus(entityID, businessDay, transactionID, transactionVersion, pollDate, synced);
        }

        /// <summary>
        /// deleteCount passes through unchanged to the data layer.
        /// </summary>
        public static int DeleteSyncedByBusinessDay(DateTime businessDay, int deleteCount)
        {
            return SalesMain.DeleteSyncedByBusinessDay(businessDay, deleteCount);
        }

        public static int GetRecordCount()
        {
            return SalesMain.GetRecordCount_Scalar();
        }

        public static int GetUnsyncedRecordCount()
        {
            return SalesMain.GetUnsyncedRecordCount_Scalar();
        }

        #endregion

        #region Day open and close times (null when there is none)

        public static DateTime? GetOpenTime(DateTime businessDay)
        {
            // The scalar comes back as text and is parsed by ToDateTime, so a null or unparsable
            // value gives null.
            return ToDateTime(SalesMain.GetOpenTime_Scalar(businessDay));
        }

        public static DateTime? GetCloseTime(DateTime businessDay)
        {
            return ToDateTime(SalesMain.GetCloseTime_Scalar(businessDay));
        }

        public static DateTime? GetNextDayOpenTime(DateTime businessDay)
        {
            return ToDateTime(SalesMain.GetNextDayOpenTime_Scalar(businessDay));
        }

        public static DateTime? GetPreviousDayCloseTime(DateTime businessDay)
        {
            return ToDateTime(SalesMain.GetPreviousDayCloseTime_Scalar(businessDay));
        }

        public static DateTime? GetLastTransactionTime(DateTime businessDay)
        {
            return ToDateTime(SalesMain.GetLastTransactionTime_Scalar(businessDay));
        }

        public static DateTime? GetPreviousDayLastTransactionTime(DateTime businessDay)
        {
            return ToDateTime(SalesMain.GetPreviousDayLastTransactionTime_Scalar(businessDay));
        }

        public static DateTime? GetLatestDayOpenDate()
        {
            // These two scalars are already DateTime? and are returned without parsing.
            return SalesMain.GetLatestDayOpenDate_Scalar();
        }

        public static DateTime? GetFirstDayCloseDate()
        {
            return SalesMain.GetFirstDayCloseDate_Scalar();
        }

        #endregion

        #region Helpers

        private static int InsertRecord(Sales record, IDbTransaction transaction)
        {
            long? salesMainID;
            // A ParentId of 0 or less is written as null rather than 0.
            int rows = SalesMainRepository.InsertSalesMain(out salesMainID, record.RecordType, record.TransactionID, record.RecordSubType, record.EntityID, record.RegisterID, record.PollDate, record.PollCount, record.PollAmount, record.ClerkID, record.ClerkName, record.CustomerID, record.Synced, record.PLUCodeID, record.PLUCode, record.SequenceNo, record.Flag, record.ApplyTax, record.ItemTax, record.PriceLevel, record.DateAdded, record.SubTypeDescription, record.POSTransactionID, record.TransactionVersion, record.ParentId > 0 ? record.ParentId : (long?)null, record.BusinessDay, record.ItemDiscount, record.SyncToken, record.AdditionalInfo, transaction);
            // Rows reported with no id returned still count as a failure. SalesMainID then keeps
            // its old value.
            if (rows <= 0 || !salesMainID.HasValue)
                return 0;
            record.SalesMainID = salesMainID.Value;
            return rows;
        }

        /// <summary>
        /// Only the first row is tested. The using also accepts a null reader, so the reader is
        /// disposed, when present, whether or not a row was found.
        /// </summary>
        private static bool HasRow(IDataReader reader)
        {
            using (reader)
            {
                return reader != null && reader.Read();
            }
        }

        private static Sales ReadOne(IDataReader reader)
        {
            using (reader)
            {
                // Only the first row is read, and any further rows are ignored.
                return reader != null && reader.Read() ? new Sales(reader, false) : null;
            }
        }

        private static DateTime? ToDateTime(string pollDate)
        {
            DateTime value;
            // Parsing uses the invariant culture, so the yyyy-MM-dd HH:mm:ss text written by
            // InsertAlertMessage reads back. A null, empty or malformed string gives null.
            return DateTime.TryParse(pollDate, CultureInfo.InvariantCulture, DateTimeStyles.None, out value) ? value : (DateTime?)null;
        }

        private static string Truncate(string text)
        {
            // Null passes through unchanged. A 300-character text keeps its first 255 characters.
            return text != null && text.Length > 255 ? text.Substring(0, 255) : text;
        }

        #endregion
    }
}
