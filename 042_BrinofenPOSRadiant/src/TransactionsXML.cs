/*
 * Imports a transaction export XML into the sales table. ProcessExport checks the root element,
 * deserializes each Transaction node on its own while keeping its raw XML, and sorts the
 * transactions by end time. Unless this is a resend, it then creates the SOD record once, and
 * passes each transaction to ProcessTransaction with a configured pause between them. A failing or
 * invalid transaction is logged and marks the result false, but later transactions still run.
 * Submit writes each transaction in one SQL transaction and versions re-imports. After a partial
 * end-of-day event, SummitPendingLiteSum can rewrite a related LiteSum control transaction.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Windows.Forms;
using System.Xml;
using System.Xml.Serialization;

using RENVATEC.Utilities;
using Brinofen.BusinessObjects.LiveLink;
using Brinofen.Common.Data;
using Brinofen.POS.Common;
using SalesRecordType = Brinofen.BusinessObjects.LiveLink.SalesRecordType;
using Brinofen.POS.Radiant.SOS;
using MxLogger = RENVATEC.Utilities.MxLogger;
using MxLogLevel = RENVATEC.Utilities.MxLogger.LogCategory;
using Brinofen.Services.LiveLink;
using System.Data.SqlClient;

namespace Brinofen.POS.Radiant
{
    /// <summary>
    /// Class for processing XML export from the TLD
    /// </summary>
    public class TransactionsXML
    {
        /// <summary>
        /// Sets the static RadiantTransactionRecords.EntityId, which every later lookup and error
        /// report in this class reads.
        /// </summary>
        public TransactionsXML(string xmlFileName)
        {
            XMLFileName = xmlFileName;
            RadiantTransactionRecords.EntityId = StoreInfoService.GetEntityId();
        }

        private TransactionExport TransExport { get; set; }
        private int EntityId { get; set; }
        private string XMLFileName { get; set; }
        private string ServiceTypeMappings { get; set; }

        /// <summary>
        /// process the export file specified to db
        /// </summary>
        public bool ProcessExport(bool resend)
        {
            var isSucceed = true;

            // An entity id of 0 or below aborts before the file is read.
            if (RadiantTransactionRecords.EntityId <= 0)
            {
                MxLogger.LogError(MxLogLevel.EpErrorLevel, @"Invalid Entity Id.");
                return false;
            }

            #region Deserialize xml export file

            try
            {
                var xmlDocument = new XmlDocument();
                // With no resolver, XmlDocument does not fetch external DTDs or entities
                // referenced by the file.
                xmlDocument.XmlResolver = null;
                xmlDocument.Load(XMLFileName);
                if (xmlDocument.DocumentElement.Name == "TransactionExport")
                {
                    // The Version attribute is required. If it is missing or not an integer, the
                    // exception falls into the catch below and the method returns false.
                    TransExport = new TransactionExport(
                        Int32.Parse(xmlDocument.DocumentElement.Attributes["Version"].Value));
                    XmlNodeList list = xmlDocument.SelectNodes("TransactionExport/Transaction");
                    var tranSerializer = new XmlSerializer(typeof (TransactionExportTransaction));
                    var tranArray = new List<TransactionExportTransaction>();
                    // Each Transaction node is deserialized separately so that its own OuterXml
                    // can be kept in RawXML next to the parsed object.
                    foreach (XmlNode item in list)
                    {
                        using (var reader = new XmlNodeReader(item))
                        {
                            var tran = (TransactionExportTransaction) tranSerializer.Deserialize(reader);
                            tran.RawXML = item.OuterXml;
                            tranArray.Add(tran);
                        }
                    }

                    // With no Transaction nodes, Transaction stays null, nothing below runs, and
                    // the method returns true.
                    if (tranArray.Count > 0)
                    {
                        TransExport.Transaction = tranArray.ToArray();
                    }
                }
                else
                {
                    throw new MxException("Invalid XML document - missing TransactionExport root element");
                }
            }
            catch (Exception ex)
            {
                POSHelper.OnError(RadiantTransactionRecords.EntityId, @"TLD File Error",
                                    string.Format("Failed to open transaction export xml file [{0}]. Exception: {1}", XMLFileName, ex),
                                    @"Failed to open transaction export xml file [{0}]. Exception: {1}", XMLFileName, ex);
                return false;
            }

            #endregion

            // process transactions
            if ((TransExport != null) && (TransExport.Transaction != null))
            {
                // need to sort based on endDate not startDate
                Array.Sort(TransExport.Transaction, delegate(TransactionExportTransaction transaction1,
                                                             TransactionExportTransaction transaction2)
                {
                    // Sorts ascending by end_time. Array.Sort is not stable, so transactions with
                    // equal end times may be processed in either order.
                    return transaction1.TranHeader.end_time.CompareTo(transaction2.TranHeader.end_time);
                });

                // create the SOD record
                if (!resend)
                {
                    // The SOD record is built from the whole export, once and before any
                    // transaction. A resend skips it.
                    RadiantSOD.CreateSOD(TransExport);
                }

                foreach (TransactionExportTransaction transaction in TransExport.Transaction)
                {
                    try
                    {
                        // Validation runs only when RadiantValidateTLD is on. An invalid
                        // transaction is reported and skipped, and the loop goes on.
                        if (RadiantConfiguration.RadiantValidateTLD && (!transaction.IsValid()))
                        {
                            // check if the current transaction is valid and skip it
                            POSHelper.OnError(RadiantTransactionRecords.EntityId, @"TLD Transaction Invalid",
                                                string.Format("Invalid transaction {0}. The transaction is not processed.", transaction.TranHeader.tran_sequence_number),
                                                @"Invalid transaction {0}.", transaction.TranHeader.tran_sequence_number);
                            isSucceed = false;
                        }
                        else
                        {
                            ProcessTransaction(transaction, resend);
                        }
                    }
                    catch (Exception ex)
                    {
                        // Exceptions from one transaction, including MxException from a
                        // rolled-back submit, are caught here. The next transaction is still
                        // processed.
                        POSHelper.OnError(RadiantTransactionRecords.EntityId, @"TLD Transaction Process Error",
                                            string.Format("Transaction {0}. Exception: {1}", transaction.TranHeader.tran_sequence_number, ex),
                                            @"Exception occurred transferring transaction records for EntityID:[{0}]. Exception: {1}", RadiantTransactionRecords.EntityId, ex);
                        isSucceed = false;
                    }

                    // The pause follows every transaction, whether it was processed, skipped or
                    // failed.
                    System.Threading.Thread.Sleep(RadiantConfiguration.RadiantTransactionProcessDelay);
                }
            }
            return isSucceed;
        }

        /// <summary>
        /// An expired transaction is dropped silently and does not affect the result.
        /// </summary>
        private void ProcessTransaction(TransactionExportTransaction transaction, bool resend)
        {
            // check if the transaction is expire
            if (transaction.IsExpired())
            {
                // just ignore it.
                return;
            }

            // Prepare Transation Records to populate to POS Management System database
            SalesList transactionRecords = RadiantTransactionRecords.GetTransactionRecords(transaction, resend);

            // Submit commits its own SQL transaction before the LiteSum step. If
            // SummitPendingLiteSum fails, the records written here stay in place.
            Submit(transactionRecords);

            if (RadiantConfiguration.RadiantLiteSumCashierCloseAfterTLD
                && transaction.TranHeader.event_id == (int)Events.PartialEod)
            {
                SummitPendingLiteSum(transaction);
            }
        }

        /// <summary>
        /// Looks up the LiteSum control record (Tender type, CustomControl subtype) for the
        /// operator, business date and financial shift. It continues only when that record's Synced
        /// state equals Acknowledged. It then deletes that transaction's records and reinserts them
        /// with version 1 and Synced 0, all in one SQL transaction.
        /// </summary>
        private void SummitPendingLiteSum(TransactionExportTransaction transaction)
        {
            bool isCommit = true;
            SqlTransaction trans = null;

            // validate if liteSum control record has been inserted into pending table.
            Sales liteSum = SalesMainService.GetRecordByClerkPLU(
                                   RadiantTransactionRecords.EntityId,
                                   transaction.TranHeader.business_date,
                                   transaction.TranHeader.operator_id,
                                   EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Tender),
                                   EnumUtils<ControlRecordSubType>.GetClassName(ControlRecordSubType.CustomControl), // reuse the custom control type
                                   transaction.FinancialShiftID,
                                   @"LiteSum");

            // A missing record, or one in any state other than Acknowledged, means no database
            // work at all.
            if (liteSum == null || liteSum.Synced != (int)POSStates.Acknowledged)
            {
                // nope, it's not acked, nothing to do since it won't crash into pos tls connection.
                return;
            }

            try
            {
                // yep, the control lite sum is reported to pos but not acked. we need deleting it from pending table
                trans = DataHelper.BeginTransaction();

                // A null transaction is turned into an exception, so the catch logs it and the
                // finally rolls back and rethrows.
                if (trans == null)
                {
                    throw new MxException("Failed to begin SQL transaction. Critical error!");
                }

                // get all the related trans records from pending.
                SalesList pendingRecords = SalesMainService.GetTransactionRecords(
                                                liteSum.EntityID,
                                                liteSum.BusinessDay,
                                                liteSum.RegisterID,
                                                liteSum.TransactionID,
                                                liteSum.SequenceNo,
                                                trans);

                // Delete and reinsert use the same entity, business day, register, transaction and
                // sequence keys, so exactly the fetched set is replaced.
                if (pendingRecords != null)
                {
                    // delete them.
                    SalesMainService.DeleteTransactionRecords(
                        liteSum.EntityID,
                        liteSum.BusinessDay,
                        liteSum.RegisterID,
                        liteSum.TransactionID,
                        liteSum.SequenceNo,
                        trans);

                    // reset their value and re-populate it into the db.
                    foreach (Sales item in pendingRecords)
                    {
                        // Every reinserted record gets version 1 and Synced 0, whatever its values
                        // were before.
                        item.TransactionVersion = 1;
                        item.Synced = 0;
                    }

                    // populate them into db.
                    SalesMainService.InsertSalesMain(pendingRecords, trans);
                }
            }
            catch (Exception ex)
            {
                // The failure is only logged here. The finally block then rolls back and throws,
                // so the caller's catch counts the transaction as failed.
                MxLogger.LogError(MxLogLevel.EpErrorLevel, @"Exception occurred inserting transaction records. Exception: {0}", ex);
                isCommit = false;
            }
            finally
            {
                if (isCommit)
                {
                    // commit and close db transaction
                    DataHelper.CommitTransaction(trans);
                }
                else
                {
                    // rollback and close db transaction
                    DataHelper.RollbackTransaction(trans);
                    throw new MxException("Failed to submit SQL transaction. Critical error!");
                }
            }
        }

        /// <summary>
        /// Writes one transaction's records in a single SQL transaction. SequenceNo -1 means a
        /// direct insert. Otherwise the batch is skipped when a record with that sequence number
        /// already exists. When the transaction exists under an earlier version, a negated copy of
        /// the old records is written and the new records get a higher version. Any exception rolls
        /// back and rethrows as MxException.
        /// </summary>
        private void Submit(SalesList transactionRecords)
        {
            var isCommit = true;

            var trans = (SqlTransaction)null;
            var transactionVersion = 0;
            if (transactionRecords != null)
            {
                try
                {
                    // begin db transaction
                    trans = DataHelper.BeginTransaction();
                    if (trans == null)
                    {
                        throw new MxException("Failed to begin SQL transaction. Critical error!");
                    }

                    // SequenceNo -1 marks an item-based import, so the duplicate and version
                    // checks are bypassed.
                    if (transactionRecords.SequenceNo == -1)
                    {
                        // item-based import for accounting gateway. no need to find dup or version duplicated transaction
                        // directly save to database.
                        SalesMainService.InsertSalesMain(transactionRecords, trans);
                    }
                    else
                    {
                        // find if any dup sequenceNo
                        var completeItemRecord = SalesMainService.GetRecordBySequenceNo(
                            transactionRecords.EntityID, transactionRecords.BusinessDate, transactionRecords.RegisterID, transactionRecords.TransactionID, transactionRecords.SequenceNo, trans);

                        // A record found for this sequence number means the batch is already
                        // stored. Nothing is inserted, and the empty SQL transaction still
                        // commits.
                        if (completeItemRecord == null)
                        {
                            // find out the current transaction version
                            transactionVersion = SalesMainService.GetLastTransactionVersion(
                                transactionRecords.EntityID, transactionRecords.BusinessDate, transactionRecords.RegisterID, transactionRecords.TransactionID, trans);

                            // A return value of -1 means this transaction has never been stored,
                            // so it is a first import.
                            if (transactionVersion != -1)
                            {
                                // resync scenario: means found same transaction in the ss_sales_main table. need to update the old and new records.
                                // has the entire transaction
                                SalesList existingRecords = SalesMainService.GetTransactionRecords(
                                    transactionRecords.EntityID, transactionRecords.BusinessDate, transactionRecords.RegisterID, transactionRecords.TransactionID, transactionVersion, trans);
                                if (existingRecords != null)
                                {
                                    // update old records, mark them as voided...
                                    existingRecords.SetVersionNumber(transactionVersion);
                                    foreach (var item in existingRecords)
                                    {
                                        // for updating foreign key purpose.
                                        item.ItemNumber = item.SalesMainID;
                                        item.ParentItemNumber = item.ParentId;
                                        // The reversal copy sits one version above the stored one
                                        // and is marked unsynced with no sync token.
                                        item.TransactionVersion = transactionVersion + 1;
                                        item.Synced = 0;
                                        item.SyncToken = null;
                                        item.BusinessDay = transactionRecords.BusinessDate;

                                        // Negate polls for void transaction when it is not tender item
                                        if (item.RecordType != EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Tender) ||
                                            item.RecordSubType != EnumUtils<ControlRecordSubType>.GetClassName(ControlRecordSubType.AmountTender))
                                        {
                                            // Negation is skipped only when the record is a Tender
                                            // of subtype AmountTender. For example, a Tender
                                            // record of another subtype, or any Item record, has
                                            // its count, amount and tax negated.
                                            item.PollCount *= -1.0;
                                            item.PollAmount *= -1.0M;
                                            item.ItemTax *= -1.0M;
                                        }
                                    }

                                    // re-insert into the db
                                    SalesMainService.InsertSalesMain(existingRecords, trans);
                                    // Parent links are corrected in memory and then written back
                                    // within the same SQL transaction.
                                    existingRecords.UpdateParentId();
                                    SalesMainService.UpdateParentId(existingRecords, trans);
                                }

                                // For example, if the stored version is 2, the negated copy is
                                // written as 3 and the new records as 4.
                                transactionVersion += 2;
                            }
                            else
                            {
                                // normal scenario: means it's the first time import of the transaction
                                transactionVersion = 0;
                            }

                            // Every new record gets the chosen version: 0 on a first import, or
                            // stored version plus 2 on a resync.
                            transactionRecords.SetVersionNumber(transactionVersion);
                            SalesMainService.InsertSalesMain(transactionRecords, trans);
                            transactionRecords.UpdateParentId();
                            SalesMainService.UpdateParentId(transactionRecords, trans);
                        }
                    }
                }
                catch (Exception ex)
                {
                    // Only logged here. The finally block rolls back and throws MxException to the
                    // caller.
                    MxLogger.LogError(MxLogLevel.EpErrorLevel, @"Exception occurred inserting transaction records. Exception: {0}", ex);
                    isCommit = false;
                }
                finally
                {
                    if (isCommit)
                    {
                        // commit and close db transaction
                        DataHelper.CommitTransaction(trans);
                    }
                    else
                    {
                        // rollback and close db transaction
                        DataHelper.RollbackTransaction(trans);
                        throw new MxException("Failed to submit SQL transaction. Critical error!");
                    }
                }

                // The delay follows only a committed submit, since a failure throws before
                // reaching it.
                System.Threading.Thread.Sleep(RadiantConfiguration.RadiantDBProcessDelay);
            }

            // Pumps the Windows message queue even when the record list was null.
            Application.DoEvents();
        }
    }
}
