/*
 * Base processor for NAXML movement files. It deserializes an NAXMLMovementReport from
 * XMLFileName, hands each tank, fuel-grade and fuel-product movement to a FuelEvent, and writes
 * the resulting records through Submit. EntityId is resolved from StoreInfoService when the object
 * is built and must be positive before any file is read. Submit writes one movement's records in a
 * single SQL transaction; when records already exist for the same transaction, it first writes
 * negated copies of the previous version. ProcessMovement's boolean result tells NAXMLMovement
 * whether to archive the file or move it to the error folder.
 */
using System;
using System.IO;
using System.Xml.Serialization;

using Brinofen.BusinessObjects.LiveLink;
using RENVATEC.Utilities;
using MMSDB = Brinofen.Common.Data;
using System.Data.SqlClient;
using Brinofen.Services.LiveLink;

namespace Brinofen.POS.NAXML
{
    /// <summary>
    /// The base clase for processing NAXML Movement messages. 
    /// </summary>
    public class MovementReport
    {
        /// <summary>
        /// Gets or sets the movement report
        /// </summary>
        NAXMLMovementReport naxmlMovementReport { get; set; }

        /// <summary>
        /// Gets or sets the entity id of this movement report
        /// </summary>
        protected int EntityId { get; set; }

        /// <summary>
        /// Gets or sets the XML file name
        /// </summary>
        public string XMLFileName { get; set; }

        /// <summary>
        /// Initializes a new instance of the MovementReport class
        /// </summary>
        public MovementReport()
        {
            // EntityId is resolved once at construction; ProcessMovement rejects zero or negative
            // values.
            this.EntityId = StoreInfoService.GetEntityId();
        }

        /// <summary>
        /// Initializes a new instance of the MovementReport class
        /// </summary>
        public MovementReport(string xmlFileName)
        {
            this.XMLFileName = xmlFileName;
            this.EntityId = StoreInfoService.GetEntityId();
        }

        /// <summary>
        /// Returns false on a bad entity ID or an unreadable file before any item is processed.
        /// After that, every item is tried, and false means at least one failed or was unsupported.
        /// </summary>
        public virtual bool ProcessMovement()
        {
            bool returnVal = true;

            if (this.EntityId <= 0)
            {
                MxLogger.LogError(MxLogger.LogCategory.EDM_FED, "Invalid Entity Id.");
                returnVal = false;
                return returnVal;
            }

            try
            {
                using (StreamReader sReader = new StreamReader(this.XMLFileName))
                {
                    XmlSerializer serializer = new XmlSerializer(typeof(NAXMLMovementReport));
                    this.naxmlMovementReport = (NAXMLMovementReport)serializer.Deserialize(sReader);
                    sReader.Close();
                }
            }
            catch (Exception x)
            {
                MxLogger.LogError(MxLogger.LogCategory.EDM_FED, "Fail to open transaction export xml file [{0}]. Exception: {1}", this.XMLFileName, x.ToString());

                returnVal = false;
                return returnVal;
            }

            // A report with no items returns true and is archived as processed.
            if (this.naxmlMovementReport != null
             && this.naxmlMovementReport.Items != null
             && this.naxmlMovementReport.Items.Length > 0)
            {
                foreach (object item in this.naxmlMovementReport.Items)
                {
                    try
                    {
                        // Only the three fuel movement kinds are written. The seven sales-side
                        // kinds listed below are accepted and ignored, and any other type is
                        // logged and fails the file while the loop continues.
                        if (item is TankProductMovement)
                        {
                            this.ProcessTPM((TankProductMovement)item);
                        }
                        else if (item is FuelGradeMovement)
                        {
                            this.ProcessFGM((FuelGradeMovement)item);
                        }
                        else if (item is FuelProductMovement)
                        {
                            this.ProcessFPM((FuelProductMovement)item);
                        }
                        else if (!(item is MerchandiseCodeMovement
                           || item is MiscellaneousSummaryMovement
                           || item is BatchSummaryMovement
                           || item is ComboSalesMovement
                           || item is ItemSalesMovement
                           || item is TaxLevelMovement
                           || item is TenderSummaryMovement))
                        {
                            MxLogger.LogError(MxLogger.LogCategory.EDM_FED, "Unsupported movement type '{0}'.", item.GetType().ToString());
                            returnVal = false;
                        }
                    }
                    catch (Exception x)
                    {
                        // An exception from one movement is logged here so later movements are
                        // still processed. This includes the MxException that Submit throws after
                        // a rollback.
                        MxLogger.LogError(MxLogger.LogCategory.EDM_FED, "Exception occurred transferring transaction records for EntityID:[{0}]. Exception: {1}", this.EntityId, x.ToString());
                        returnVal = false;
                    }
                }
            }

            return returnVal;
        }

        private void ProcessFGM(FuelGradeMovement movementFGM)
        {
            FuelEvent fuel = new FuelEvent(movementFGM, this.EntityId);
            var records = fuel.GetSalesList();
            this.Submit(records);
        }

        private void ProcessFPM(FuelProductMovement movementFGM)
        {
            FuelEvent fuel = new FuelEvent(movementFGM, this.EntityId);
            var records = fuel.GetSalesList();
            this.Submit(records);
        }

        private void ProcessTPM(TankProductMovement movementTPM)
        {
            FuelEvent fuel = new FuelEvent(movementTPM, this.EntityId);
            var records = fuel.GetSalesList();
            this.Submit(records);
        }


        /// <summary>
        /// Predicate for RemoveAll, so null entries never reach the insert calls.
        /// </summary>
        static bool IsNull(Sales sales)
        {
            if (sales == null) return true;
            else return false;
        }

        #region Submit method
        /// <summary>
        /// Processes all the transctions for this Txn using the SalesMain and SalesDetails services.
        /// </summary>
        protected void Submit(SalesList transactionRecords)
        {
            bool returnVal = true;
            SqlTransaction sqlTransaction = null;
            int version = 0;

            // A null list is silently ignored.
            if (transactionRecords == null) return;

            transactionRecords.RemoveAll(IsNull);

            if (transactionRecords != null)
            {
                try
                {
                    sqlTransaction = Brinofen.Common.Data.DataHelper.BeginTransaction();

                    if (sqlTransaction == null)
                    {
                        throw new MxException("Failed to begin SQL transaction. Critical error!");
                    }

                    // A list with SequenceNo -1 is inserted directly, with no duplicate lookup and
                    // no versioning.
                    if (transactionRecords.SequenceNo == -1)
                    {
                        SalesMainService.InsertSalesMain(transactionRecords, sqlTransaction);
                    }
                    else if (null == SalesMainService.GetRecordBySequenceNo(transactionRecords.EntityID, transactionRecords.BusinessDate, transactionRecords.RegisterID, transactionRecords.TransactionID, transactionRecords.SequenceNo, sqlTransaction))  // IR-2032-002
                    {
                        // Reaching this line means no stored record matches this sequence number.
                        // When one does match, nothing is inserted and the empty transaction is
                        // committed.
                        version = SalesMainService.GetLastTransactionVersion(transactionRecords.EntityID, transactionRecords.BusinessDate, transactionRecords.RegisterID, transactionRecords.TransactionID, sqlTransaction);

                        // Example: if the last stored version is 0, the earlier rows are
                        // re-inserted as version 1 with count, amount and tax negated, and the new
                        // rows are written as version 2. When the lookup returns -1, the new rows
                        // start at version 0.
                        if (version != -1)
                        {
                            SalesList previouList = SalesMainService.GetTransactionRecords(transactionRecords.EntityID, transactionRecords.BusinessDate, transactionRecords.RegisterID, transactionRecords.TransactionID, version, sqlTransaction);

                            if (previouList != null)
                            {
                                previouList.SetVersionNumber(version);

                                // Each reversal row stores its old SalesMainID in ItemNumber and
                                // its old parent in ParentItemNumber. It is also reset to unsynced
                                // with no sync token and given the new list's business date.
                                foreach (Sales sales in previouList)
                                {
                                    sales.ItemNumber = sales.SalesMainID;
                                    sales.ParentItemNumber = sales.ParentId;
                                    sales.TransactionVersion = version + 1;
                                    sales.PollCount = sales.PollCount * (-1);
                                    sales.PollAmount = sales.PollAmount * -1;
                                    sales.ItemTax = sales.ItemTax * -1;
                                    sales.Synced = 0;
                                    sales.SyncToken = null;
                                    sales.BusinessDay = transactionRecords.BusinessDate;
                                }

                                SalesMainService.InsertSalesMain(previouList, sqlTransaction);

                                // UpdateParentId runs only after InsertSalesMain, first in memory
                                // and then in the database; the new rows below follow the same
                                // order.
                                previouList.UpdateParentId();
                                SalesMainService.UpdateParentId(previouList, sqlTransaction);
                            }

                            version = version + 2;
                        }
                        else
                        {
                            version = 0;
                        }

                        // The chosen version is stamped on every new row before the insert.
                        transactionRecords.SetVersionNumber(version);

                        SalesMainService.InsertSalesMain(transactionRecords, sqlTransaction);

                        transactionRecords.UpdateParentId();
                        SalesMainService.UpdateParentId(transactionRecords, sqlTransaction);
                    }
                }
                catch (Exception x)
                {
                    MxLogger.LogError(MxLogger.LogCategory.EDM_FED, "Exception occurred inserting transaction records for EntityID:[{0}]. Exception: {1}", transactionRecords.EntityID, x.ToString());
                    returnVal = false;
                }
                finally
                {
                    // The transaction commits only when no exception occurred. Otherwise it is
                    // rolled back and a generic MxException is thrown, so the caller sees a
                    // failure but the original exception appears only in the log.
                    if (returnVal)
                    {
                        Brinofen.Common.Data.DataHelper.CommitTransaction(sqlTransaction);
                    }
                    else
                    {
                        Brinofen.Common.Data.DataHelper.RollbackTransaction(sqlTransaction);
                        throw new MxException("Failed to submit SQL transaction. Critical error!");
                    }
                }
            }
        }
        #endregion
    }
}
