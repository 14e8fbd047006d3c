/*
 * Imports ARTS transaction-log XML exports into the sales tables for one entity.
 * ProcessExportXmlFiles runs a batch through ProcessTranExportXmlFiles and purges old Archive and
 * Error files only when the batch covered every matching file. Each file is parsed by
 * TransactionsXML, and each transaction in it is turned into a SalesMainDetailList by
 * ARTSTransactionRecords. Submit writes each list in its own SQL transaction, inserting the rows
 * and then updating their parent ids. A file is archived to Archive if everything in it succeeded,
 * or to Error otherwise, with configured pauses between transactions, submits and files.
 */
using System;
using System.Data.SqlClient;
using System.IO;
using System.Threading;
using Brinofen.ARTS;
using Brinofen.Common.Data;
using Brinofen.POS.Common;
using Brinofen.Services.LiveLink;
using RENVATEC.Utilities;
using Brinofen.ARTS.Exceptions;

namespace Brinofen.POS.ARTS
{
    public class ArtsPosImport
    {
        /// <summary>
        /// Processes all of the xml files in the given directory.
        /// </summary>
        public void ProcessExportXmlFiles(int entityID)
        {
            // The result is false when the file count exceeded the batch cap, so cleanup is left
            // for a later call that drains the folder.
            bool transactionFilesCompleted = ProcessTranExportXmlFiles(entityID);
            if (transactionFilesCompleted)
            {
                XMLFilesService.DeleteArchivedXmlFiles(Path.Combine(ARTSConfiguration.ARTSXMLFilePath, "Archive"), ARTSConfiguration.ARTSArchiveDaysBeforeObsolete);
                XMLFilesService.DeleteArchivedXmlFiles(Path.Combine(ARTSConfiguration.ARTSXMLFilePath, "Error"), ARTSConfiguration.ARTSErrorDaysBeforeObsolete);
            }
        }

        private bool ProcessTranExportXmlFiles(int entityID)
        {
            FileInfo[] tldFileInfoList = XMLFilesService.GetXmlFileList(ARTSConfiguration.ARTSXMLFilePath, ARTSConfiguration.ARTSTLDExportXMLFileMask);
            // Having no files counts as complete, so the cleanup still runs.
            if (tldFileInfoList == null || tldFileInfoList.Length == 0)
            {
                return true;
            }

            int totalNumberFiles = tldFileInfoList.Length;
            bool allFilesCompleted = true;
            
            // process xml files in a batch
            if (totalNumberFiles > ARTSConfiguration.ARTSNumberOfFilePerProcess)
            {
                // For example, 45 files with a cap of 20 sets the loop to 20 and the result to
                // false; the other 25 are left for later calls.
                totalNumberFiles = ARTSConfiguration.ARTSNumberOfFilePerProcess;
                allFilesCompleted = false;
            }

            // Takes the first entries in the order GetXmlFileList returned them.
            for (int k = 0; k < totalNumberFiles; k++)
            {
                // Any failed transaction clears this flag, so the whole file goes to Error even
                // though its other transactions were already committed by Submit.
                bool success = true;
                try
                {
                    TransactionsXML tXMLconv = new TransactionsXML(tldFileInfoList[k].FullName, entityID);
                    POSLogType transactionRecords = tXMLconv.ProcessExport();
                    // The entity id is checked only after the file is parsed. The exception is
                    // caught below, only logged, and the file is archived to Error.
                    if (entityID <= 0)
                    {
                        throw new ArtsInvalidEntityException("Invalid Entity Id.", entityID);
                    }
                    if (transactionRecords != null && transactionRecords.Transaction != null)
                    {
                        foreach (POSLogTransaction transaction in transactionRecords.Transaction)
                        {
                            try
                            {
                                // convert the POSLogTransaction into SalesMainDetailList records
                                ARTSTransactionRecords dbTranRecs = new ARTSTransactionRecords(transaction);
                                // assign the entityId value
                                dbTranRecs.EntityId = entityID;
                                dbTranRecs.POSServiceTypeMapping = ARTSConfiguration.ARTSServiceTypeMappings;
                                // get the transaction records
                                dbTranRecs.GetTransactionRecords();
                                // insert database records
                                Submit(dbTranRecs.SalesList);
                            }
                            catch (Exception ex)
                            {
                                // A failed transaction is logged and the loop moves on to the next
                                // one instead of abandoning the file.
                                POSHelper.OnError(entityID, "TLD Transaction Process Error", string.Format("Transaction {0}. Exception: {1}", transaction.SequenceNumber, ex), "Exception occurred transferring transaction records for EntityID:[{0}]. Exception: {1}", entityID, ex);
                                success = false;
                            }
                            Thread.Sleep(ARTSConfiguration.ARTSTransactionProcessDelay);
                        }
                    }
                }
                catch (ArtsFileProcessException ex)
                {
                    // The specific ARTS exception types are caught before the general Exception,
                    // each with its own error title.
                    POSHelper.OnError(entityID, "TLD File Process Error", string.Format("File: {0}. Exception: {1}", tldFileInfoList[k].Name, ex), "Exception occurred processing xml file, invalid EntityID. Exception: {0}", ex.ToString());
                    success = false;
                }
                catch (ArtsInvalidEntityException ex)
                {
                    MxLogger.LogError(MxLogger.LogCategory.Exception, "Exception occurred initialising xml import, invalid EntityID. Exception: {0}", ex);
                    success = false;
                }
                catch (ArtsXmlException ex)
                {
                    POSHelper.OnError(entityID, "TLD XML Process Error", string.Format("File: {0}. Exception: {1}", tldFileInfoList[k].Name, ex), "Exception occurred validating xml file. Exception: {0}", ex);
                    success = false;
                }
                catch (Exception ex)
                {
                    POSHelper.OnError(entityID, "TLD Process Error", string.Format("File: {0}. Exception: {1}", tldFileInfoList[k].Name, ex), "Exception occurred processing xml data. Exception: {0}", ex);
                    success = false;
                }
                finally
                {
                    // Runs whether or not an exception escaped, so every processed file is
                    // archived to one of the two folders.
                    if (success)
                    {
                        XMLFilesService.ArchiveXmlFile(tldFileInfoList[k], Path.Combine(ARTSConfiguration.ARTSXMLFilePath, "Archive"), ARTSConfiguration.ARTSCompressArchiveTLD);
                    }
                    else
                    {
                        XMLFilesService.ArchiveXmlFile(tldFileInfoList[k], Path.Combine(ARTSConfiguration.ARTSXMLFilePath, "Error"));
                    }
                }

                Thread.Sleep(ARTSConfiguration.ARTSFileProcessDelay);
            }
            // The result is false only when the batch was capped; per-file failures do not affect
            // it.
            return allFilesCompleted;
        }

        private void Submit(SalesMainDetailList transactionRecords)
        {
            bool success = true;
            SqlTransaction transaction = null;

            // A null or empty list writes nothing and skips the delay.
            if (transactionRecords != null && transactionRecords.Count > 0)
            {
                try
                {
                    transaction = DataHelper.BeginTransaction();

                    if (transaction == null)
                    {
                        throw new Exception("Failed to begin SQL transaction. Critical error!");
                    }

                    // The duplicate check below takes its key fields from the first record, so
                    // that record must be the header.
                    if (transactionRecords[0].RecordType != "H")
                    {
                        throw new Exception("Invalid transaction, first record must be a header");
                    }

                    // When the header already exists, nothing is inserted but success stays true
                    // and the empty transaction is committed, so a re-imported transaction is
                    // skipped silently.
                    if (!SalesMainService.CheckTransactionExists(transactionRecords[0].EntityID, transactionRecords[0].PollDate, transactionRecords[0].TransactionID, transactionRecords[0].RecordType, transactionRecords[0].RecordSubType, transactionRecords[0].TransactionVersion, transaction))
                    {
                        InsertSalesMainDetail(transactionRecords, transaction);
                        // The in-memory list update runs after every record has its SalesMainID
                        // from InsertSalesMainDetail; the database update then writes each
                        // record's ParentId.
                        transactionRecords.UpdateParentId();
                        UpdateParentId(transactionRecords, transaction);
                    }
                }
                catch (Exception ex)
                {
                    MxLogger.LogError(MxLogger.LogCategory.Exception, "Exception occurred inserting transaction records. Exception: {0}", ex.ToString());
                    success = false;
                }
                finally
                {
                    if (success)
                    {
                        DataHelper.CommitTransaction(transaction);
                    }
                    else
                    {
                        DataHelper.RollbackTransaction(transaction);
                        // Rolls back, then rethrows so the per-transaction catch in
                        // ProcessTranExportXmlFiles logs it and marks the file failed.
                        throw new Exception("Failed to submit SQL transaction. Critical error!");
                    }
                }
                // This pause follows only a committed submit, because a failure has already
                // thrown.
                Thread.Sleep(ARTSConfiguration.ARTSDBProcessDelay);
            }
        }

        private void InsertSalesMainDetail(SalesMainDetailList transactionRecords, SqlTransaction sqlTransaction)
        {
            // insert records into the database
            long? salesMainId = null;
            // salesMainId is passed by ref and reused, so each call receives the id left by the
            // previous insert. Reading .Value throws if it is still null, which makes Submit roll
            // back.
            foreach (SalesMainDetail rec in transactionRecords)
            {
                SalesMainService.InsertSalesMainDetail(ref salesMainId, rec.RecordType, rec.TransactionID, rec.RecordSubType, rec.EntityID, rec.RegisterID, rec.PollDate, rec.PollCount, rec.PollAmount, rec.ClerkID, rec.ClerkName, rec.CustomerID, rec.Synced, rec.PLUCodeID, rec.PLUCode, rec.SequenceNo, rec.Flag, rec.ApplyTax, rec.ItemTax ?? 0, rec.PriceLevel, rec.DateAdded, rec.SubTypeDescription, rec.POSTransactionID, rec.TransactionVersion, null, rec.ParentId, rec.BusinessDay, rec.ItemDiscount, null, sqlTransaction);
                rec.SalesMainID = salesMainId.Value;
            }
        }

        private void UpdateParentId(SalesMainDetailList transactionRecords, SqlTransaction sqlTransaction)
        {
            // update parent ids
            foreach (SalesMainDetail rec in transactionRecords)
            {
                // This runs inside the same SQL transaction as the inserts, so a failure here also
                // undoes them.
                SalesMainService.UpdateParentId(rec.SalesMainID, rec.ParentId, sqlTransaction);
            }
        }
    }
}
