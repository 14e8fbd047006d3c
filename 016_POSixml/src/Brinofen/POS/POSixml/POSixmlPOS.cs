/*
 * Writes one parsed POSixml transaction to the sales tables with versioning, inside a single SQL
 * transaction. The SalesMainList from the base class is copied into a SalesList. If a prior
 * version exists, its records are reinserted with negated amounts as a reversal, and the new
 * records go in two versions later. Otherwise the new records go in as version 0. Success commits;
 * any failure rolls back and throws. The class also supplies the entity id check and error
 * reporting to POSixmlBase.
 */
using System;
using System.Windows.Forms;
using Brinofen.LiveLink.Interface;
using Brinofen.Common.POSixml;
using RENVATEC.Utilities;
using System.Threading;
using Brinofen.POS.Common;
using Brinofen.Services.LiveLink;
using Brinofen.BusinessObjects.LiveLink;
using System.Data.SqlClient;
using Brinofen.Common.Data;
using Sales = Brinofen.BusinessObjects.LiveLink.Sales;
using SalesRecordType = Brinofen.BusinessObjects.LiveLink.SalesRecordType;
using ControlRecordSubType = Brinofen.BusinessObjects.LiveLink.ControlRecordSubType;

namespace Brinofen.POS.POSixml
{
    public class POSixmlPOS : POSixmlBase
    {
        /// <summary>
        /// Passes the configured delivery-charge and gift-card-sale pay types to the base class for
        /// every file.
        /// </summary>
        public POSixmlPOS(string fileName) : base(fileName, POSixmlConfiguration.POSixmlDeliveryChargePayType, POSixmlConfiguration.POSixmlGiftCardSalePayType) { }

        #region Helper Methods

        /// <summary>
        /// Copies header fields, mapping BusinessDay to BusinessDate, then copies each item field
        /// by field into a new Sales. Always returns a new list, empty if the source has no items.
        /// </summary>
        private SalesList SalesListTransform(SalesMainList salesMainList)
        {
            SalesList lists = new SalesList()
            {
                EntityID = salesMainList.EntityID,
                RegisterID = salesMainList.RegisterID,
                SequenceNo = salesMainList.SequenceNo,
                TransactionID = salesMainList.TransactionID,
                BusinessDate = salesMainList.BusinessDay
            };
            
            foreach (var item in salesMainList)
            {
                lists.Add(new Sales()
                {
                    SalesMainID = item.SalesMainID,
                    RecordType = item.RecordType,
                    TransactionID = item.TransactionID,
                    RecordSubType = item.RecordSubType,
                    EntityID = item.EntityID,
                    RegisterID = item.RegisterID,
                    PollDate = item.PollDate,
                    PollCount = item.PollCount,
                    PollAmount = item.PollAmount,
                    ClerkID = item.ClerkID,
                    ClerkName = item.ClerkName,
                    CustomerID = item.CustomerID,
                    Synced = item.Synced,
                    PLUCodeID = item.PLUCodeID,
                    PLUCode = item.PLUCode,
                    SequenceNo = item.SequenceNo,
                    Flag = item.Flag,
                    ApplyTax = item.ApplyTax,
                    ItemTax = item.ItemTax,
                    PriceLevel = item.PriceLevel,
                    DateAdded = item.DateAdded,
                    SubTypeDescription = item.SubTypeDescription,
                    POSTransactionID = item.POSTransactionID,
                    TransactionVersion = item.TransactionVersion,
                    SyncToken = item.SyncToken,
                    ParentId = item.ParentId,
                    BusinessDay = item.BusinessDay,
                    ItemNumber = item.ItemNumber,
                    ParentItemNumber = item.ParentItemNumber
                });
            }
            return lists;
        }

        #endregion

        #region Overirdes

        /// <summary>
        /// Ordering within the transaction: read the last version, insert the reversal and fix its
        /// parent ids, then insert the new records and fix theirs.
        /// </summary>
        protected override bool Submit(SalesMainList salesMainList)
        {
            SalesList lists = SalesListTransform(salesMainList);
            bool success = true;
            SqlTransaction sqlTransaction = null;

            if (lists == null)
            {
                Application.DoEvents();
                return success;
            }
            try
            {
                // Every query and insert below shares this transaction, so the reversal and the
                // new version are committed or rolled back together.
                sqlTransaction = DataHelper.BeginTransaction();

                if (sqlTransaction == null)
                {
                    throw new MxException("Failed to begin SQL transaction. Critical error!");
                }

                // A result of -1 is treated as "no earlier version of this
                // entity/date/register/transaction".
                int versionNumber = SalesMainService.GetLastTransactionVersion(
                            lists.EntityID,
                            lists.BusinessDate,
                            lists.RegisterID,
                            lists.TransactionID,
                            sqlTransaction);

                if (versionNumber != -1)
                {
                    SalesList previousTransactions = SalesMainService.GetTransactionRecords(
                        lists.EntityID,
                        lists.BusinessDate,
                        lists.RegisterID,
                        lists.TransactionID,
                        versionNumber,
                        sqlTransaction);

                    if (previousTransactions != null)
                    {
                        previousTransactions.SetVersionNumber(versionNumber);

                        foreach (Sales item in previousTransactions)
                        {
                            // Keeps the old row ids in ItemNumber and ParentItemNumber, and marks
                            // the copy unsynced with no sync token so it is sent again as a new
                            // record.
                            item.ItemNumber = item.SalesMainID;
                            item.ParentItemNumber = item.ParentId;
                            item.TransactionVersion = versionNumber + 1;
                            item.Synced = 0;
                            item.SyncToken = null;
                            item.BusinessDay = lists.BusinessDate;

                            // Negates every record except Control records with the ManagerMode
                            // subtype, which are copied unchanged. Example: PollCount 2,
                            // PollAmount 5.00 and ItemTax 0.40 become -2, -5.00 and -0.40.
                            if (item.RecordType != EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Control) ||
                                item.RecordSubType != EnumUtils<ControlRecordSubType>.GetClassName(ControlRecordSubType.ManagerMode))
                            {
                                item.PollCount = item.PollCount * -1;
                                item.PollAmount = item.PollAmount * -1;
                                item.ItemTax = item.ItemTax * -1;
                            }
                        }
                        // Insert the reversal records
                        SalesMainService.InsertSalesMain(previousTransactions, sqlTransaction);
                        // Parent ids are recomputed in memory and then written back, after the
                        // rows exist in the database.
                        previousTransactions.UpdateParentId();
                        SalesMainService.UpdateParentId(previousTransactions, sqlTransaction);
                    }
                    // Example: last stored version 3 gives a reversal at version 4 and new records
                    // at version 5. A first submission is stored as version 0.
                    versionNumber = versionNumber + 2;
                }
                else
                {
                    versionNumber = 0;
                }

                lists.SetVersionNumber(versionNumber);

                // Insert the new records
                SalesMainService.InsertSalesMain(lists, sqlTransaction);
                lists.UpdateParentId();
                SalesMainService.UpdateParentId(lists, sqlTransaction);
            }
            catch (Exception e)
            {
                MxLogger.LogError(
                    MxLogger.LogCategory.FileIO,
                    "Exception occurred inserting transaction records. Exception: {0}",
                    e.ToString());
                success = false;
            }
            finally
            {
                // Commits only on success. On failure it rolls back and throws MxException, so
                // this method never returns false; the original exception is only logged.
                if (success)
                {
                    DataHelper.CommitTransaction(sqlTransaction);
                }
                else
                {
                    DataHelper.RollbackTransaction(sqlTransaction);
                    throw new MxException("Failed to submit SQL transaction. Critical error!");
                }
            }
            // Milliseconds to pause after each committed transaction, 100 by default.
            Thread.Sleep(POSixmlConfiguration.POSixmlDBProcessDelay);

            // Pumps pending Windows Forms messages so a UI thread stays responsive between
            // database writes.
            Application.DoEvents();

            return success;
        }

        /// <summary>
        /// Any entity id above zero counts as an activated store. Zero or less logs an error and
        /// returns false.
        /// </summary>
        protected override bool GetEntityID()
        {
            base.EntityID = modLiveLink.GetEntityId();
            
            if (base.EntityID > 0)
            {
                return true;
            }

            LogError("No store is activated.");
            return false;
        }

        /// <summary>
        /// Sends the same text as both the reported message and the log message.
        /// </summary>
        protected override void LogError(string logMmessage)
        {
            POSHelper.OnError(base.EntityID, "TLD Transaction Process Error", logMmessage, logMmessage);
        }

        #endregion
    }
}
