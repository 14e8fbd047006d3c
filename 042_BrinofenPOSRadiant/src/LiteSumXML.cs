/*
 * Reads an XML summary export from a file, deserializes it into a RadiantDocument and turns its
 * per-operator-shift sections into batches of Sales records stored through SalesMainService.
 * ProcessExport is the entry point: it checks the entity id that the constructor placed in the
 * shared static LiteSumRecords.EntityId, deserializes the file and passes the document to
 * ProcessLiteSumDocument. That method writes start-of-day data, then open and close batches for
 * each shift, then a summary tax batch, and finally end-of-day data. Every batch goes through
 * Submit, which runs it in its own SQL transaction and stores a new version when the transaction
 * already exists. An exception from any batch stops the rest of the document, and ProcessExport
 * reports it and returns false.
 */
using System;
using System.IO;
using System.Xml.Serialization;
using System.Data.SqlClient;

using RENVATEC.Utilities;

using Brinofen.BusinessObjects.LiveLink;
using Brinofen.POS.Radiant.LiteSum;
using Brinofen.Services.LiveLink;
using Brinofen.POS.Common;
using SalesRecordType = Brinofen.BusinessObjects.LiveLink.SalesRecordType;
using Brinofen.Common.Data;

namespace Brinofen.POS.Radiant
{
    /// <summary>
    /// Loads and parses transactions from Lite Sum
    /// </summary>
    class LiteSumXML
    {
        #region Properties
        /// <summary>
        /// Holds the deserialized export once ProcessExport has read the file. It stays null until
        /// then, and ProcessExport reports a null result as having no data instead of processing
        /// it.
        /// </summary>
        private RadiantDocument LiteSumDocument { get; set; }
        private int EntityId { get; set; }
        /// <summary>
        /// Path given to the constructor. It is used both to open the file and in every error
        /// message, so failures can be traced back to the file.
        /// </summary>
        private string XMLFileName { get; set; }
        /// <summary>
        /// Set once by the constructor from the file name alone; see the constructor for how the
        /// value is derived.
        /// </summary>
        private bool IsClosed { get; set; }
        #endregion

        #region Constructors
        public LiteSumXML(string xmlFileName)
        {
            XMLFileName = xmlFileName;                                
            // The entity id is stored in the static LiteSumRecords.EntityId rather than on this
            // instance, so every LiteSumXML and the LiteSumRecords builders share it, and the most
            // recent constructor call decides its value. ProcessExport refuses to run when it is
            // zero or negative.
            LiteSumRecords.EntityId = StoreInfoService.GetEntityId();
            // True when the file name contains the substring "_Closed_" anywhere, for example
            // "Store_Closed_1.xml"; the match is case-sensitive, so "_closed_" gives false.
            IsClosed = (xmlFileName.IndexOf("_Closed_") == -1) ? false : true;
        }
        #endregion

        /// <summary>
        /// Loads the LiteSum summary export file, and process the LiteSum data
        /// </summary>
        /// <returns>true - on success, false - on failure</returns>
        public bool ProcessExport()
        {
            // Starts true and is cleared by either processing failure below, while the earlier
            // failure paths return false directly.
            bool result = true;
            
            #region Check & Get EntityId
            // A non-positive id means the lookup in the constructor gave nothing usable; in that
            // case the file is not even opened and nothing is written.
            if (LiteSumRecords.EntityId <= 0)
            {
                MxLogger.LogError(MxLogger.LogCategory.Radiant, "Invalid Entity Id.");
                return false; // terminate
            }
            #endregion

            #region Open XML File and Deserialize
            try
            {
                // Any failure to open or deserialize the file, such as a missing file or XML that
                // does not fit RadiantDocument, is caught below, logged and turned into a false
                // result before any database work starts.
                using (StreamReader sr = new StreamReader(XMLFileName))
                {
                    // The serializer maps the whole file onto the RadiantDocument type, whose
                    // array properties hold the document's sections.
                    XmlSerializer serializer = new XmlSerializer(typeof(RadiantDocument));                    
                    LiteSumDocument = (RadiantDocument)serializer.Deserialize(sr);                    
                    sr.Close();
                }
            }
            catch (Exception exx)
            {
                // Only the log entry is written here, while processing failures further down also
                // go through POSHelper.OnError.
                MxLogger.LogError(MxLogger.LogCategory.Radiant, "Fail to open LiteSum export xml file [{0}]. Exception: {1}", XMLFileName, exx.ToString());
                result = false;
                return result; // terminate
            }
            #endregion

            #region Process LiteSum Data
            if (null != LiteSumDocument)
            {
                try
                {
                    // Every exception raised while building or submitting records ends here,
                    // including the MxException that Submit throws after a rollback, so one failed
                    // batch stops the rest of the document. Batches committed before it stay
                    // committed, because each Submit call uses its own transaction.
                    ProcessLiteSumDocument(LiteSumDocument);     // processing LiteSum data    
                }
                catch (Exception exx)
                {
                    // POSHelper.OnError receives the entity id, a subject, a detailed body, and a
                    // format string with its arguments. The no-data branch below calls it with the
                    // same layout.
                    POSHelper.OnError(LiteSumRecords.EntityId, // entity ID
                        "LiteSum Process Error", // subject
                        String.Format("LiteSum Process Error. File : {0}. Exception: {1}", XMLFileName, exx.ToString()), // detail message                        
                        "Fail to process LiteSum export xml file [{0}]. Exception: {1}",
                        XMLFileName,
                        exx.ToString());
                    result = false;
                }
            }
            else // no records to process
            {
                POSHelper.OnError(LiteSumRecords.EntityId, // entity ID
                        "LiteSum Process Error", // subject
                        String.Format("LiteSum Process Error. No data to process in LiteSum export xml file {0}.", XMLFileName), // detail message
                        "No data to process in LiteSum export xml file [{0}].",
                        XMLFileName);
                result = false;
            }
            #endregion
            // Returns true only when the entity id was valid, the file deserialized to a non-null
            // document, and processing threw nothing.
            return result;
        }
                
        /// <summary>
        /// Processes the given RadiantDocument
        /// </summary>
        /// <param name="liteSumDocument">RadiantDocument</param>
        private void ProcessLiteSumDocument(RadiantDocument liteSumDocument)
        {
            // The start-of-day step runs before any shift data, and the end-of-day step runs after
            // the summary taxes. The order of the sections in this method is the order in which
            // their records reach the database.
            RadiantSOD.CreateSOD(liteSumDocument);

            #region Operator Stats By Employee Shift
            // Operator Statistics By Employee Shift 
            if (liteSumDocument.OperStatsByEmployeeShift != null)
            {
                // Each shift entry goes through two independent checks: an open batch for any
                // non-zero shift, and a close batch only when that shift is also settled.
                for (int i = 0; i < liteSumDocument.OperStatsByEmployeeShift.Length; i++)
                {
                    RadiantDocumentOperStatsByEmployeeShift opShift = liteSumDocument.OperStatsByEmployeeShift[i];                    
                    // Convert.ToInt32 turns a null ShiftId into 0, so entries without a shift id
                    // are skipped. A non-numeric id throws instead, which aborts the whole
                    // document through the catch in ProcessExport.
                    if (null != opShift && Convert.ToInt32(opShift.ShiftId) != 0)
                    {
                        #region Cashier Open
                        // clear record cache
                        LiteSumRecords.Reset();

                        SalesList transactionRecords = new SalesList();
                        Sales headerRecord = LiteSumRecords.GetCashierOpenTransactionHeaderRecord(opShift);
                        
                        // The open batch is inserted only if no record yet matches the header's
                        // business day, type, subtype, register, clerk and PLU fields. This keeps
                        // a reprocessed file from adding a second cashier open for the same shift.
                        if (!SalesMainService.CheckExists(headerRecord.BusinessDay, headerRecord.RecordType, headerRecord.RecordSubType,
                            headerRecord.RegisterID, headerRecord.ClerkID, headerRecord.PLUCodeID, headerRecord.PLUCode))
                        {
                            #region Insert cashier open data
                            // transaction header
                            transactionRecords.AddSalesRecord(headerRecord);

                            // operator shift record
                            transactionRecords.Add(LiteSumRecords.GetOperatorShiftRecord(Convert.ToInt32(opShift.ShiftId), headerRecord));

                            // cashier open record
                            transactionRecords.Add(LiteSumRecords.GetCashierOpenRecord(opShift, headerRecord));

                            // Submitted without reversal: if the transaction key already exists,
                            // Submit stores these rows as the next version and leaves the earlier
                            // rows untouched.
                            Submit(transactionRecords, false);

                            #endregion
                        }
                        #endregion
                    }
                    
                    // Close handling also requires the shift to be settled, so an unsettled shift
                    // gets only its open batch on this pass.
                    if (null != opShift && Convert.ToInt32(opShift.ShiftId) != 0 && opShift.IsSettled())
                    {
                        #region Cashier Close, Offline Credit Declined, 
                        // clear record cache
                        LiteSumRecords.Reset();

                        // Offline Credit Declined - check cashier close transaction exists or not
                        SalesList offlineCreditDeclined = new SalesList();
                        // The close header and the operator shift record built from it are shared
                        // by every close batch below, so all of those batches carry the same
                        // transaction identity fields.
                        Sales closeTransactionHeaderRecord = LiteSumRecords.GetCashierCloseTransactionHeaderRecord(opShift);                        
                        Sales operatorShiftRecord = LiteSumRecords.GetOperatorShiftRecord(Convert.ToInt32(opShift.ShiftId), closeTransactionHeaderRecord);
                       
                        // If the close header already exists, the shift was closed on an earlier
                        // pass and only an offline-credit-declined batch is written. Otherwise the
                        // full close runs, but only once the drawer events show a final pick-up
                        // for this operator and shift. A settled shift that meets neither
                        // condition writes nothing on this pass.
                        if (SalesMainService.CheckExists(closeTransactionHeaderRecord.BusinessDay, closeTransactionHeaderRecord.RecordType, closeTransactionHeaderRecord.RecordSubType,
                            closeTransactionHeaderRecord.RegisterID, closeTransactionHeaderRecord.ClerkID, closeTransactionHeaderRecord.PLUCodeID, closeTransactionHeaderRecord.PLUCode))
                        {
                            #region Cashier Close Exists
                            // check for offline credit transaction
                            closeTransactionHeaderRecord.PollDate = RadiantSOD.GetAdjustedTransactionTimeForBusinessDay(closeTransactionHeaderRecord.BusinessDay, 
                                Convert.ToDateTime(liteSumDocument.CreationTimestamp)).ToString("yyyy-MM-dd HH:mm:ss");
                            // Changing the subtype and PLU code gives this batch a key different
                            // from the close header checked above. Before that, PollDate is set
                            // from the document's CreationTimestamp, adjusted by RadiantSOD to
                            // this business day and formatted as yyyy-MM-dd HH:mm:ss.
                            closeTransactionHeaderRecord.RecordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.MoniesByMOPPayIn);
                            closeTransactionHeaderRecord.PLUCode = RadiantConfiguration.RadiantOfflineCreditDeclinedName;

                            // The declined record is built after the header changes, so it is
                            // created against the modified header rather than the original close
                            // header.
                            Sales offlineCreditDeclinedRecord = LiteSumRecords.GetOfflineCreditDeclinedRecord(opShift, closeTransactionHeaderRecord);
                            offlineCreditDeclined.AddSalesRecord(closeTransactionHeaderRecord);
                            offlineCreditDeclined.Add(offlineCreditDeclinedRecord);

                            // Submitted without reversal, so a repeated pass that finds this key
                            // again adds the rows as a further version.
                            Submit(offlineCreditDeclined, false);
                            #endregion
                        }
                        else if (HasFinalPickUpForOperatorShift(opShift.OperatorId, opShift.ShiftId, liteSumDocument))
                        {                            
                            #region Insert cashier close and other data
                            // Each of the eight calls below submits its own transaction, and each
                            // starts with the same header and operator shift record. All of them
                            // except the cashier close are skipped when they find no detail rows,
                            // and the cashier close always goes last.
                            SubmitSalesByItemTranRecords(liteSumDocument, opShift, closeTransactionHeaderRecord, operatorShiftRecord);

                            SubmitDiscountByEmployeeShiftRecords(liteSumDocument, opShift, closeTransactionHeaderRecord, operatorShiftRecord);

                            SubmitMoniesByMopEmployeeShiftRecords(liteSumDocument, opShift, closeTransactionHeaderRecord, operatorShiftRecord);
                            
                            // then service charge
                            SubmitServiceChargeByEmployeeShiftRecords(liteSumDocument, opShift, closeTransactionHeaderRecord, operatorShiftRecord);

                            // then drawer events
                            SubmitDrawerEventByMopEmployeeShiftRecords(liteSumDocument, opShift, closeTransactionHeaderRecord, operatorShiftRecord);

                            // then oper stats
                            SubmitOperStatsByEmployeeShiftRecords(opShift, closeTransactionHeaderRecord, operatorShiftRecord);

                            // then offline credits
                            SubmitOfflineCreditRecords(opShift, closeTransactionHeaderRecord, operatorShiftRecord);

                            // and then cashier close
                            SubmitCashierCloseRecords(opShift, closeTransactionHeaderRecord, operatorShiftRecord);
                            #endregion
                        }
                        #endregion
                    }
                }
            }
            #endregion
           
            #region Check & Submit Summary Taxes
            // Runs once per document, after every shift has been handled, and is the only batch
            // submitted with reversal enabled.
            SubmitSummaryTaxData(liteSumDocument);
            #endregion

            #region EOD
            // set or update EOD for each business day
            RadiantSOD.CreateEOD(liteSumDocument);
            #endregion            
        }

        #region Private - GetXXXRecords methods
        /// <summary>
        /// Gets the Sales By ItemTran record(s) for given operator id, shift id, given business day
        /// </summary>
        /// <param name="operatorId">operator id</param>
        /// <param name="shiftId">shift id</param>        
        /// <param name="liteSumDocument">liteSumDocument</param>
        /// <param name="headerRecord">header record</param>
        /// <returns>list of sales</returns>
        private SalesList GetSalesByItemTranRecords(string operatorId, string shiftId, 
            RadiantDocument liteSumDocument, Sales headerRecord)
        {
            // The three aggregate records start null and are passed by ref to the LiteSumRecords
            // update helpers. One that is still null after the loop means no entry of that kind
            // matched.
            Sales premiumsRecord = null;
            Sales giftCardReloadsRecord = null;            
            Sales giftCardActivitiesRecord = null;
            SalesList records = new SalesList();

            if (liteSumDocument.SalesByItemTran != null)
            {
                for (int i = 0; i < liteSumDocument.SalesByItemTran.Length; i++)
                {
                    RadiantDocumentSalesByItemTran salesByItem = liteSumDocument.SalesByItemTran[i];
                    // Only entries for this operator and shift are considered, and both ids are
                    // compared as exact strings.
                    if (salesByItem.OperatorId == operatorId
                        && salesByItem.ShiftId == shiftId)
                    {
                        // is premiums
                        if (salesByItem.ExternalId == "999998")
                        {
                            // Entries whose ExternalId equals this literal are folded into the
                            // single premiums record and are not tested against the gift card
                            // rules below.
                            LiteSumRecords.UpdatePremiumsRecords(salesByItem, headerRecord, ref premiumsRecord);
                            continue;
                        }

                        // is gift card                        
                        if (salesByItem.SalesItemType == "SVC Reload")
                        {
                            // Reload entries with any other transaction type match none of the
                            // three rules and are ignored.
                            if (salesByItem.TransactionType == "Regular Sale" ||
                                salesByItem.TransactionType == "Refund Previous Tran")
                            {
                                LiteSumRecords.UpdateGiftCardReloadsRecords(salesByItem, headerRecord, ref giftCardReloadsRecord);
                                continue;
                            }
                        }

                        // is gift card sales activity
                        if (salesByItem.SalesItemType == "Stored Value Card")
                        {
                            // Stored value card entries count as activity only for the same two
                            // transaction types. Any entry matching none of the three rules adds
                            // nothing to the result.
                            if (salesByItem.TransactionType == "Regular Sale" ||
                                salesByItem.TransactionType == "Refund Previous Tran")
                            {
                                LiteSumRecords.UpdateGiftCardActivitiesRecords(salesByItem, headerRecord, ref giftCardActivitiesRecord);
                                continue;
                            }
                        }
                    }
                }

                #region Adding generated records
                // An aggregate is added only when its count or amount is non-zero, so one whose
                // count and amount both ended at 0 produces no record.
                if (null != premiumsRecord)
                {
                    if (premiumsRecord.PollCount != 0
                        || premiumsRecord.PollAmount != 0)
                    {
                        records.Add(premiumsRecord);
                    }
                }

                if (null != giftCardReloadsRecord)
                {
                    if (giftCardReloadsRecord.PollCount != 0
                        || giftCardReloadsRecord.PollAmount != 0)
                    {
                        records.Add(giftCardReloadsRecord);
                    }
                }

                if (null != giftCardActivitiesRecord)
                {
                    if (giftCardActivitiesRecord.PollCount != 0
                        || giftCardActivitiesRecord.PollAmount != 0)
                    {
                        records.Add(giftCardActivitiesRecord);
                    }
                }
                #endregion
            }

            // Returns an empty list when the section is missing or nothing matched;
            // SubmitSalesByItemTranRecords then skips its batch.
            return records;        
        }

        /// <summary>
        /// Gets the Moneies By MOP Employee Shift records for given operator id, shift id, given business day
        /// </summary>
        /// <param name="operatorId">operator id</param>
        /// <param name="shiftId">shift id</param>        
        /// <param name="liteSumDocument">liteSumDocument</param>
        /// <param name="headerRecord">header record</param>
        /// <returns>list of sales</returns>
        private SalesList GetMoniesByMopEmployeeShiftRecords(string operatorId, string shiftId, 
            RadiantDocument liteSumDocument, Sales headerRecord)
        {
            // Cash entries are merged into one cash record and a running tips total, both updated
            // by ref. Every other method of payment gets its own records from LiteSumRecords.
            Sales cashRecord = null;
            decimal tipsAmount = decimal.Zero;
            SalesList records = new SalesList();

            if (liteSumDocument.MoniesByMopEmployeeShift != null)
            {
                for (int i = 0; i < liteSumDocument.MoniesByMopEmployeeShift.Length; i++)
                {
                    RadiantDocumentMoniesByMopEmployeeShift monies = liteSumDocument.MoniesByMopEmployeeShift[i];
                    if (monies.OperatorId == operatorId
                        && monies.ShiftId == shiftId)
                    {
                        if (monies.MopType == "Cash")
                        {
                            LiteSumRecords.UpdateMoniesByMopEmployeeShiftCashRecords(monies, headerRecord, ref cashRecord, ref tipsAmount);
                        }
                        else
                        {
                            records.AddRange(LiteSumRecords.GetMoniesByMopEmployeeShiftRecords(monies, headerRecord));
                        }
                    }
                }

                if (null != cashRecord)
                {
                    // The cash record goes through AddNoneZero, while the tips record below is
                    // added with Add once the tips total is non-zero.
                    records.AddNoneZero(cashRecord);
                    if (tipsAmount != decimal.Zero)
                    {
                        // The tips record is built from the cash record and then given its own
                        // subtype, the cash PLU code with "Tips" appended, a count of 1 and the
                        // whole tips total. For example, a tips total of 12.50 yields one row with
                        // count 1 and amount 12.50.
                        Sales tipsRecord = new Sales(cashRecord);

                        tipsRecord.RecordSubType = "OPShift_" + EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.Tips);
                        tipsRecord.PLUCode = tipsRecord.PLUCode + "Tips";
                        tipsRecord.PollCount = 1;
                        tipsRecord.PollAmount = tipsAmount;
                        records.Add(tipsRecord);
                    }
                }
            }
                        
            // Empty when the section is missing or no entry matched this operator and shift.
            return records;
        }

        /// <summary>
        /// Gets the drawer event by money by MOP employee shift records
        /// </summary>
        /// <param name="operatorId">operator id</param>
        /// <param name="shiftId">shift id</param>        
        /// <param name="liteSumDocument">liteSumDocument</param>
        /// <param name="headerRecord">header record</param>
        /// <returns>list of sales</returns>
        private SalesList GetDrawerEventByMopEmployeeShiftRecords(string operatorId, string shiftId, 
            RadiantDocument liteSumDocument, Sales headerRecord)
        {            
            SalesList records = new SalesList();

            if (liteSumDocument.DrawerEventByMopEmployeeShift != null)
            {
                for (int i = 0; i < liteSumDocument.DrawerEventByMopEmployeeShift.Length; i++)
                {
                    RadiantDocumentDrawerEventByMopEmployeeShift drawerEvent = liteSumDocument.DrawerEventByMopEmployeeShift[i];
                    if (drawerEvent.OperatorId == operatorId
                        && drawerEvent.ShiftId == shiftId)
                    {
                        // The document's InformAccount is passed along with each drawer event. One
                        // event may yield several records, hence AddRange.
                        records.AddRange(LiteSumRecords.GetDrawerEventByMopEmployeeShiftRecords(drawerEvent, liteSumDocument.InformAccount, headerRecord));
                    }
                }
            }

            return records;
        }

        /// <summary>
        /// Returns true at the first drawer event for this operator and shift whose type is exactly
        /// "Final Pick Up". It returns false when the section is missing or has no such event.
        /// ProcessLiteSumDocument uses it to hold back the full close until the final pick-up
        /// appears.
        /// </summary>
        private bool HasFinalPickUpForOperatorShift(string operatorId, string shiftId, RadiantDocument liteSumDocument)
        {
            if (liteSumDocument.DrawerEventByMopEmployeeShift != null)
            {
                for (int i = 0; i < liteSumDocument.DrawerEventByMopEmployeeShift.Length; i++)
                {
                    RadiantDocumentDrawerEventByMopEmployeeShift drawerEvent = liteSumDocument.DrawerEventByMopEmployeeShift[i];
                    if (drawerEvent.OperatorId == operatorId
                        && drawerEvent.ShiftId == shiftId && drawerEvent.DrawerEventType == "Final Pick Up")
                    {
                        return true;
                    }
                }
            }

            return false;
        }

        /// <summary>
        /// Gets the discount by employee shift records
        /// </summary>
        /// <param name="operatorId">operator id</param>
        /// <param name="shiftId">shift id</param>        
        /// <param name="liteSumDocument">liteSumDocument</param>
        /// <param name="headerRecord">header record</param>
        /// <returns>list of sales</returns>
        private SalesList GetDiscountByEmployeeShiftRecords(string operatorId, string shiftId, 
            RadiantDocument liteSumDocument, Sales headerRecord)
        {
            SalesList records = new SalesList();
            if (liteSumDocument.DiscountByEmployeeShift != null)
            {
                for (int i = 0; i < liteSumDocument.DiscountByEmployeeShift.Length; i++)
                {
                    RadiantDocumentDiscountByEmployeeShift discount = liteSumDocument.DiscountByEmployeeShift[i];
                    if (discount.OperatorId == operatorId
                        && discount.ShiftId == shiftId)
                    {
                        // Each discount entry maps to exactly one record, added with Add, while
                        // the other sections use AddRange.
                        records.Add(LiteSumRecords.GetDiscountByEmployeeShiftRecords(discount, headerRecord));
                    }
                }                
            }

            return records;  
        }

        /// <summary>
        /// Gets the service charge by employee shift records
        /// </summary>
        /// <param name="operatorId">operator id</param>
        /// <param name="shiftId">shift id</param>        
        /// <param name="liteSumDocument">liteSumDocument</param>
        /// <param name="headerRecord">header record</param>
        /// <returns>list of sales</returns>
        private SalesList GetServiceChargeByEmployeeShiftRecords(string operatorId, string shiftId, 
            RadiantDocument liteSumDocument, Sales headerRecord)
        {
            SalesList records = new SalesList();
            if (liteSumDocument.ServiceChargeByEmployeeShift != null)
            {
                for (int i = 0; i < liteSumDocument.ServiceChargeByEmployeeShift.Length; i++)
                {
                    RadiantDocumentServiceChargeByEmployeeShift serviceCharge = liteSumDocument.ServiceChargeByEmployeeShift[i];
                    if (serviceCharge.OperatorId == operatorId
                        && serviceCharge.ShiftId == shiftId)
                    {
                        // One service charge entry may produce several records, all tied to the
                        // header passed in.
                        records.AddRange(LiteSumRecords.GetServiceChargeByEmployeeShiftRecords(serviceCharge, headerRecord));
                    }
                }
            }

            return records;
        }
        #endregion

        #region Private - SQL Transactions Helper Methods
        /// <summary>
        /// Submits list of Sales
        /// </summary>
        /// <param name="transactionRecords">list of Sales records to insert</param>
        private void Submit(SalesList transactionRecords, bool reverse)
        {
            // Starts true and is cleared only by an exception; the finally block uses it to choose
            // between commit and rollback.
            bool transactionCommit = true;            
            SqlTransaction sqlTransaction = null;

            // A null list does nothing, and no transaction is begun for it.
            if (transactionRecords != null)
            {
                try
                {
                    // begin SQL transaction
                    sqlTransaction = DataHelper.BeginTransaction();
                    // A null transaction is treated as fatal. The throw lands in the catch below,
                    // which leads to the rollback branch.
                    if (null == sqlTransaction)
                    {
                        throw new MxException("Failed to begin SQL transaction. Critical error!");
                    }

                    #region Update (Version) and Insert SalesMain
                    // Looks up the batch by entity, business date, register, transaction id and
                    // sequence number inside the open transaction. No match means the transaction
                    // has never been stored, so its rows are inserted as they are.
                    if (null == SalesMainService.GetRecordBySequenceNo(transactionRecords.EntityID, transactionRecords.BusinessDate,
                        transactionRecords.RegisterID, transactionRecords.TransactionID, transactionRecords.SequenceNo, sqlTransaction))
                    {
                        // if transaction items not exist, insert the records
                        SalesMainService.InsertSalesMain(transactionRecords, sqlTransaction);
                    }
                    else
                    {
                        // otherwise, terminate the current transaction version and insert records with new version no
                        int versionNo = 0;
                        // Reads the latest stored version of the transaction; the code below
                        // treats -1 as no version found.
                        versionNo = SalesMainService.GetLastTransactionVersion(transactionRecords.EntityID,
                            transactionRecords.BusinessDate, transactionRecords.RegisterID, transactionRecords.TransactionID, sqlTransaction);

                        // reverse the sales amount
                        if (reverse && versionNo != -1)
                        {
                            // With reversal, the rows of the latest version are loaded, their
                            // count, amount and tax negated, and inserted as the next version, so
                            // summing over all versions cancels the old figures. Example: latest
                            // version 2 with amount 40.00 becomes a version 3 row of -40.00, and
                            // the new rows are then stored as version 4.
                            SalesList reverseSalesMainRecords = SalesMainService.GetTransactionRecords(transactionRecords.EntityID,
                                transactionRecords.BusinessDate, transactionRecords.RegisterID, transactionRecords.TransactionID, versionNo, sqlTransaction);

                            if (null != reverseSalesMainRecords)
                            {
                                versionNo++;
                                foreach (Sales salesMainRecord in reverseSalesMainRecords)
                                {
                                    salesMainRecord.TransactionVersion = versionNo;
                                    salesMainRecord.PollCount = salesMainRecord.PollCount * -1;
                                    salesMainRecord.PollAmount = salesMainRecord.PollAmount * -1;
                                    salesMainRecord.ItemTax = salesMainRecord.ItemTax * -1;

                                    // The reversal rows start with Synced 0 and no SyncToken. They
                                    // also take the business date of the incoming batch rather
                                    // than the date stored with the old rows.
                                    salesMainRecord.Synced = 0;
                                    salesMainRecord.SyncToken = null;

                                    salesMainRecord.BusinessDay = transactionRecords.BusinessDate;
                                }

                                // The reversal rows are inserted in the same SQL transaction as
                                // the new rows, so a later failure rolls both back together.
                                SalesMainService.InsertSalesMain(reverseSalesMainRecords, sqlTransaction);
                            }
                        }

                        // increment version no
                        versionNo ++;
                        // The new rows always take the version after the last one used. Without
                        // reversal, latest version 2 gives 3; a lookup result of -1 gives version
                        // 0.
                        transactionRecords.SetVersionNumber(versionNo);

                        // insert sales main record
                        SalesMainService.InsertSalesMain(transactionRecords, sqlTransaction);
                    }
                    #endregion
                }
                catch (Exception exx)
                {
                    MxLogger.LogError(MxLogger.LogCategory.Radiant, "Exception occurred inserting transaction records for EntityID:[{0}]. Exception: {1}",
                        transactionRecords.EntityID, exx.ToString());
                    transactionCommit = false;
                }
                finally
                {
                    // Each Submit call commits or rolls back on its own. After a rollback it
                    // throws MxException, so the caller's remaining batches are not submitted and
                    // the error reaches ProcessExport.
                    if (transactionCommit)
                        DataHelper.CommitTransaction(sqlTransaction);
                    else
                    {
                        DataHelper.RollbackTransaction(sqlTransaction);
                        throw new MxException("Failed to submit SQL transaction. Critical error!");
                    }
                }
            }
        }

        /// <summary>
        /// Submits sales by item tran records
        /// </summary>
        /// <param name="opShift">operator shift</param>
        /// <param name="liteSumDocument">liteSumDocument</param>
        /// <param name="headerRecord">header record</param>
        /// <param name="operatorShiftRecord">operator shift record</param>
        private void SubmitSalesByItemTranRecords(RadiantDocument liteSumDocument, 
            RadiantDocumentOperStatsByEmployeeShift opShift, Sales headerRecord, Sales operatorShiftRecord)
        {
            SalesList allRecords = new SalesList();

            // The header and operator shift record head the list so the batch carries their
            // identity. The batch is submitted only when at least one sales-by-item record was
            // found.
            allRecords.AddSalesRecord(headerRecord);
            allRecords.Add(operatorShiftRecord);

            SalesList salesByItemTranRecords = GetSalesByItemTranRecords(opShift.OperatorId, opShift.ShiftId,
                liteSumDocument, headerRecord);
            if (salesByItemTranRecords.Count > 0)
            {
                allRecords.AddRange(salesByItemTranRecords);

                Submit(allRecords, false);
            }
        }

        /// <summary>
        /// Submits discount by employee shift records
        /// </summary>
        /// <param name="opShift">operator shift</param>
        /// <param name="liteSumDocument">liteSumDocument</param>
        /// <param name="headerRecord">header record</param>
        /// <param name="operatorShiftRecord">operator shift record</param>
        private void SubmitDiscountByEmployeeShiftRecords(RadiantDocument liteSumDocument,
            RadiantDocumentOperStatsByEmployeeShift opShift, Sales headerRecord, Sales operatorShiftRecord)
        {
            SalesList allRecords = new SalesList();

            // Same layout as the other close batches: header, operator shift record, then discount
            // rows, submitted only when there is at least one discount row.
            allRecords.AddSalesRecord(headerRecord);
            allRecords.Add(operatorShiftRecord);

            SalesList discountRecords = GetDiscountByEmployeeShiftRecords(opShift.OperatorId, opShift.ShiftId,
                liteSumDocument, headerRecord);
            if (discountRecords.Count > 0)
            {
                allRecords.AddRange(discountRecords);

                Submit(allRecords, false);
            }
        }

        /// <summary>
        /// Submits monies by MOP employee shift records
        /// </summary>
        /// <param name="opShift">operator shift</param>
        /// <param name="liteSumDocument">liteSumDocument</param>
        /// <param name="headerRecord">header record</param>
        /// <param name="operatorShiftRecord">operator shift record</param>
        private void SubmitMoniesByMopEmployeeShiftRecords(RadiantDocument liteSumDocument, 
            RadiantDocumentOperStatsByEmployeeShift opShift, Sales headerRecord, Sales operatorShiftRecord)
        {
            SalesList allRecords = new SalesList();

            allRecords.AddSalesRecord(headerRecord);
            allRecords.Add(operatorShiftRecord);

            // Cash and tips rows come back merged from the helper, so this batch holds one cash
            // row per shift plus its tips row when tips were recorded.
            SalesList moneiesByMOP = GetMoniesByMopEmployeeShiftRecords(opShift.OperatorId, opShift.ShiftId,
                liteSumDocument, headerRecord);
            if (moneiesByMOP.Count > 0)
            {
                allRecords.AddRange(moneiesByMOP);

                Submit(allRecords, false);
            }
        }

        /// <summary>
        /// Submits service charge by employee shift records
        /// </summary>
        /// <param name="opShift">operator shift</param>
        /// <param name="liteSumDocument">liteSumDocument</param>
        /// <param name="headerRecord">header record</param>
        /// <param name="operatorShiftRecord">operator shift record</param>
        private void SubmitServiceChargeByEmployeeShiftRecords(RadiantDocument liteSumDocument, 
            RadiantDocumentOperStatsByEmployeeShift opShift, Sales headerRecord, Sales operatorShiftRecord)
        {
            SalesList allRecords = new SalesList();

            allRecords.AddSalesRecord(headerRecord);
            allRecords.Add(operatorShiftRecord);

            // Service charge rows for this shift only; the document-wide service charge section is
            // read again later by SubmitSummaryTaxData.
            SalesList serviceChargeRecords = GetServiceChargeByEmployeeShiftRecords(opShift.OperatorId, opShift.ShiftId,
                liteSumDocument, headerRecord);
            if (serviceChargeRecords.Count > 0)
            {
                allRecords.AddRange(serviceChargeRecords);

                Submit(allRecords, false);
            }            
        }

        /// <summary>
        /// Submits drawer event by MOP employee shift records
        /// </summary>
        /// <param name="opShift">operator shift</param>
        /// <param name="liteSumDocument">liteSumDocument</param>
        /// <param name="headerRecord">header record</param>
        /// <param name="operatorShiftRecord">operator shift record</param>
        private void SubmitDrawerEventByMopEmployeeShiftRecords(RadiantDocument liteSumDocument, 
            RadiantDocumentOperStatsByEmployeeShift opShift, Sales headerRecord, Sales operatorShiftRecord)
        {
            SalesList allRecords = new SalesList();

            allRecords.AddSalesRecord(headerRecord);
            allRecords.Add(operatorShiftRecord);

            // Drawer event rows include the final pick-up that allowed this close to run.
            SalesList drawerEventRecords = GetDrawerEventByMopEmployeeShiftRecords(opShift.OperatorId, opShift.ShiftId,
                liteSumDocument, headerRecord);
            if (drawerEventRecords.Count > 0)
            {
                allRecords.AddRange(drawerEventRecords);

                Submit(allRecords, false);
            }   
        }

        /// <summary>
        /// Submits Operator Statistics By Employee Shift records
        /// </summary>
        /// <param name="opShift">operator shift</param>
        /// <param name="headerRecord">header record</param>
        /// <param name="operatorShiftRecord">operator shift record</param>
        private void SubmitOperStatsByEmployeeShiftRecords(RadiantDocumentOperStatsByEmployeeShift opShift, 
            Sales headerRecord, Sales operatorShiftRecord)
        {
            SalesList allRecords = new SalesList();

            allRecords.AddSalesRecord(headerRecord);
            allRecords.Add(operatorShiftRecord);

            // The oper stats rows come straight from the shift entry, with no document section to
            // filter.
            SalesList operStatsByEmployeeShiftRecords = LiteSumRecords.GetOperStatsByEmployeeShiftRecords(opShift, headerRecord);
            if (operStatsByEmployeeShiftRecords.Count > 0)
            {
                allRecords.AddRange(operStatsByEmployeeShiftRecords);

                Submit(allRecords, false);
            }
        }

        /// <summary>
        /// Submits Offline Credit records
        /// </summary>
        /// <param name="opShift">operator shift</param>
        /// <param name="headerRecord">header record</param>
        /// <param name="operatorShiftRecord">operator shift record</param>
        private void SubmitOfflineCreditRecords(RadiantDocumentOperStatsByEmployeeShift opShift, Sales headerRecord, Sales operatorShiftRecord)
        {
            SalesList allRecords = new SalesList();

            allRecords.AddSalesRecord(headerRecord);
            allRecords.Add(operatorShiftRecord);

            // Offline credit rows come from the shift entry as well, and are submitted only when
            // LiteSumRecords returns at least one.
            SalesList offlineCreditRecords = LiteSumRecords.GetOfflineCreditRecords(opShift, headerRecord);
            if (offlineCreditRecords.Count > 0)
            {
                allRecords.AddRange(offlineCreditRecords);

                Submit(allRecords, false);
            }
        }

        /// <summary>
        /// Submits Cashier Close records
        /// </summary>
        /// <param name="opShift">operator shift</param>
        /// <param name="headerRecord">header record</param>
        /// <param name="operatorShiftRecord">operator shift record</param>
        private void SubmitCashierCloseRecords(RadiantDocumentOperStatsByEmployeeShift opShift, 
            Sales headerRecord, Sales operatorShiftRecord)
        {
            SalesList allRecords = new SalesList();

            allRecords.AddSalesRecord(headerRecord);
            allRecords.Add(operatorShiftRecord);

            // The cashier close record is included only when this configuration flag is on, but
            // the shift validation record is always included. So this batch is never empty and is
            // submitted unconditionally.
            if (RadiantConfiguration.RadiantCashierCloseFormLiteSum)
            {
                allRecords.Add(LiteSumRecords.GetCashierCloseRecord(opShift, headerRecord));
            }

            allRecords.Add(LiteSumRecords.GetShiftValidationRecord(opShift, headerRecord));

            // The check looks for a Control record with subtype OPShift, this shift id and PLU
            // code "TLD" for the clerk and business day. Only when none exists yet are all rows of
            // this batch given synced status 100.
            if (RadiantConfiguration.RadiantLiteSumCashierCloseAfterTLD)
            {
                // mark as synced since cashier close will be submitted after TLD management
                if (null == SalesMainService.GetRecordByClerkPLU(headerRecord.EntityID, headerRecord.BusinessDay,
                    headerRecord.ClerkID, EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Control),
                    EnumUtils<ControlRecordSubType>.GetClassName(ControlRecordSubType.OPShift), Convert.ToInt32(opShift.ShiftId), "TLD", null))
                {
                    allRecords.SetSyncedStatus(100);
                }
            }

            // Submitted without reversal, like the other shift batches.
            Submit(allRecords, false);
        }

        /// <summary>
        /// Submits Summary Taxes data, Service Charge By Employee Shift
        /// </summary>
        /// <param name="liteSumDocument">liteSumDocument</param>
        private void SubmitSummaryTaxData(RadiantDocument liteSumDocument)
        {
            RadiantDocumentTaxReportCategory[] taxRecords = liteSumDocument.TaxReportCategory;
            RadiantDocumentTaxExemptSales[] taxExemptSalesRecords = liteSumDocument.TaxExemptSales;
            // Any one of the three sections being non-empty is enough to build the summary batch;
            // a document with all three empty or missing writes no summary.
            if ((taxRecords != null && taxRecords.Length > 0)
                || (taxExemptSalesRecords != null && taxExemptSalesRecords.Length > 0)
                || (liteSumDocument.ServiceChargeByEmployeeShift != null && liteSumDocument.ServiceChargeByEmployeeShift.Length > 0))
            {
                DateTime businessDay;
                // The business day comes from the first element of the first non-empty section,
                // checked in this order: tax categories, tax exempt sales, service charges. For
                // example, with no tax categories but two exempt sales rows, the first exempt
                // row's BusinessDate is used.
                if (null != taxRecords && taxRecords.Length > 0)
                {
                    businessDay = Convert.ToDateTime(taxRecords[0].BusinessDate);
                }
                else if (null != taxExemptSalesRecords && taxExemptSalesRecords.Length > 0)
                {
                    businessDay = Convert.ToDateTime(taxExemptSalesRecords[0].BusinessDate);
                }
                else
                {
                    businessDay = Convert.ToDateTime(liteSumDocument.ServiceChargeByEmployeeShift[0].BusinessDate);
                }

                SalesList allRecords = new SalesList();

                #region Sales Main
                // The header is added to the list before its BusinessDay is set to the date chosen
                // above. The same header object is then passed to every record builder below.
                Sales headerRecord = LiteSumRecords.GetSummaryTransactionHeaderRecord(liteSumDocument, businessDay);
                allRecords.AddSalesRecord(headerRecord);
                headerRecord.BusinessDay = businessDay;
                #endregion
                    
                // The tax and exempt arrays are passed even when one of them is null or empty,
                // since only one section has to be present to reach this point.
                allRecords.AddRange(LiteSumRecords.GetTaxReportCategoryRecords(taxRecords, headerRecord));
                allRecords.AddRange(LiteSumRecords.GetTaxExemptSalesRecords(taxExemptSalesRecords, headerRecord));  
                allRecords.AddRange(LiteSumRecords.GetPIFRecords(liteSumDocument.ServiceChargeByEmployeeShift, headerRecord));
                // Oper stats are included here even though their presence is not part of the
                // condition above.
                allRecords.AddRange(LiteSumRecords.GetPIFRecordsForOperStats(liteSumDocument.OperStatsByEmployeeShift, headerRecord));
                // Reversal is enabled for the summary only. When Submit finds this summary
                // transaction already stored, it first inserts a negated copy of the previous
                // version and then the new rows, so the day's summary is replaced rather than
                // added to.
                Submit(allRecords, true);
            }
        }
        #endregion
    }
}
