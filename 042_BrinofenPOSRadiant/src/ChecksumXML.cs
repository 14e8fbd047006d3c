/*
 * Reads a Radiant end-of-day checksum XML file and compares its transaction count and debit total
 * with the checksum LiveLink already holds for that business date. It then stores the outcome as
 * sales records. ProcessChecksum deserializes the file into ChecksumExport and hands it to
 * ProcessExportCheckSum, which runs the comparison, builds four records through
 * GetExportCheckSumRecords, writes them in one SQL transaction through Submit, may launch a TLD
 * re-export through ReexportTLD, and ends with RadiantSOD.CreateEOD. A mismatch is reported
 * through the ValidationStatus property, not the return value. The list of re-exported business
 * days is static, so every instance in the process shares it.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Xml.Serialization;
using System.Data.SqlClient;
using System.Diagnostics;
using RENVATEC.Utilities;
using Brinofen.BusinessObjects.LiveLink;
using Brinofen.Common.Data;
using Brinofen.POS.Common;
using SalesRecordType = Brinofen.BusinessObjects.LiveLink.SalesRecordType;
using Brinofen.Services.LiveLink;

namespace Brinofen.POS.Radiant
{
    /// <summary>
    /// One instance handles one file. The constructor reads the store's entity id once, and
    /// ProcessChecksum refuses to run when that id is zero or negative.
    /// </summary>
    public class ChecksumXML
    {
        /// <summary>
        /// Holds the business dates already re-exported in this process. ProcessExportCheckSum
        /// checks and fills it, so a date triggers at most one re-export until the process
        /// restarts, however many checksum files for that date arrive.
        /// </summary>
        private static List<DateTime> ReexportedBusinessDays = new List<DateTime>();

        /// <summary>
        /// Holds the deserialized file. ProcessChecksum sets it, and it stays null until then.
        /// </summary>
        private ExportChecksum ChecksumExport { set; get; }
        private int EntityId { set; get; }
        private string XMLFileName { set; get; }

        /// <summary>
        /// Starts true and is only ever set to false, by a count or amount mismatch. Nothing resets
        /// it, so a second ProcessChecksum on the same instance keeps an earlier false.
        /// </summary>
        public bool ValidationStatus { set; get; }

        public ChecksumXML(string xmlFileName)
        {
            this.XMLFileName = xmlFileName;
            this.EntityId = StoreInfoService.GetEntityId();
            this.ValidationStatus = true;
        }

        /// <summary>
        /// Returns false when the entity id is not positive, when the file cannot be opened or
        /// deserialized, or when deserialization yields null. Otherwise it returns true whether or
        /// not the totals matched, so callers read ValidationStatus for that. Exceptions raised
        /// after deserialization, such as the one Submit throws on a failed insert, are not caught
        /// here and reach the caller.
        /// </summary>
        public bool ProcessChecksum()
        {
            // Declared as a constant, so every path that gets past the early returns ends in true.
            const bool result = true;

            if (EntityId <= 0)
            {
                MxLogger.LogError(MxLogger.LogCategory.Radiant, "Invalid Entity Id.");
                return false;
            }

            try
            {
                // Any exception from opening the file or from XmlSerializer, malformed XML
                // included, goes to the catch below and is reported with the file name.
                using (var reader = new StreamReader(XMLFileName))
                {
                    var serializer = new XmlSerializer(typeof(ExportChecksum));
                    this.ChecksumExport = (ExportChecksum)serializer.Deserialize(reader);
                    reader.Close();
                }
            }
            catch (Exception ex)
            {
                POSHelper.OnError(this.EntityId, "Checksum File Error",
                                  string.Format("Failed to open Checksum xml file [{0}]. Exception: {1}",
                                                XMLFileName, ex.ToString()),
                                  "Fail to open checksum export xml file [{0}]. Exception: {1}",
                                  XMLFileName, ex.ToString());
                return false;
            }
            
            // XmlSerializer can return null for a document whose root element is empty, so this
            // case is reported separately from a read failure.
            if (this.ChecksumExport != null)
            {
                this.ProcessExportCheckSum(ChecksumExport);
            }
            else
            {
                POSHelper.OnError(this.EntityId, "Checksum Process Error",
                                  string.Format("No data to process in checksum export xml file [{0}].",
                                                XMLFileName),
                                  "No data to process in checksum export xml file [{0}].",
                                  XMLFileName);
                return false;
            }

            return result;
        }

        /// <summary>
        /// The order of steps matters. The comparison sets ValidationStatus before
        /// GetExportCheckSumRecords reads it, and the records are submitted before the re-export
        /// and CreateEOD run, so a failed submit throws and skips both.
        /// </summary>
        private void ProcessExportCheckSum(ExportChecksum checksumExport)
        {
            // The business date keys the LiveLink lookup, the re-export list and the records. A
            // value that cannot be converted throws here, outside ProcessChecksum's try block.
            DateTime businessDate = System.Convert.ToDateTime(checksumExport.business_date);
            // get LiveLink checksum
            Checksum salesChecksum = SalesMainService.GetChecksumByBusinessDate(businessDate);
            // When LiveLink has no checksum for the date there is nothing to compare.
            // ValidationStatus stays true, and the validation record later carries a zero count
            // and a zero amount.
            if (salesChecksum != null)
            {
                // Either difference counts as a mismatch. For example, a file with tran_count 120
                // and debit_total 1500.00 fails against a PollCount of 119 even when PollAmount is
                // also 1500.00.
                if (salesChecksum.PollAmount != checksumExport.debit_total || salesChecksum.PollCount != checksumExport.tran_count)
                {
                    POSHelper.OnError(RadiantTransactionRecords.EntityId, "LiveLink Checksum Validation Mismatch", string.Format("LiveLink Checksum Validation Mismatch for [{0}].  Count: checksumExport.tran_count {1} - PollCount {2}. Amount: checksumExport.debit_total {3} - PollAmount {4}.",
                        checksumExport.business_date, checksumExport.tran_count, salesChecksum.PollCount, checksumExport.debit_total, salesChecksum.PollAmount), string.Empty);
                    ValidationStatus = false;
                }
            }
            // Receives ValidationStatus as it stands after the comparison, and salesChecksum,
            // which may be null.
            SalesList transactionRecords = this.GetExportCheckSumRecords(checksumExport, this.ValidationStatus, salesChecksum);
            this.Submit(transactionRecords);

            // A re-export needs all three conditions: a mismatch, the configuration switch turned
            // on, and a date not already in ReexportedBusinessDays.
            if (!ValidationStatus && RadiantConfiguration.RadiantTLDReexportOnChecksumMismatch && !ReexportedBusinessDays.Contains(businessDate))
            {
                // The date is recorded before the command is launched, so even a launch that fails
                // inside ReexportTLD uses up this date's single attempt.
                ReexportedBusinessDays.Add(businessDate);
                ReexportTLD(businessDate);
            }

            // Runs for every file that reaches this point, matched or not.
            RadiantSOD.CreateEOD(checksumExport);
        }

        /// <summary>
        /// Builds four records for one business date, all sharing the transaction id looked up for
        /// the DayCheck summary type. The first is an "EODChecksum" header typed as a menu item,
        /// followed by three financial records holding the file's count, the file's amount and the
        /// validation outcome. Most other fields are fixed placeholders declared below. Only the
        /// validation record depends on validationStatus and salesChecksum.
        /// </summary>
        public SalesList GetExportCheckSumRecords(ExportChecksum checksumExport, bool validationStatus, Checksum salesChecksum)
        {
            SalesList transactionRecords = new SalesList();

            int entityId = this.EntityId;
            string ownerId = string.Empty;
            var defaultTenderCode = 0;
            var transactionType = 0;
            int sequenceNo = 0;
            DateTime businessDate = System.Convert.ToDateTime(checksumExport.business_date);
            // This one value serves as both the records' transaction id and their last-summary id,
            // so all four records group under the same DayCheck transaction.
            long radiantCheckSumTransactionId = RadiantServices.GetTransactionIDForBusinessDate(RadiantServices.LiteSumTranType.DayCheck, businessDate);
            long radiantLastSumTransactionId = radiantCheckSumTransactionId;
            int itemId = 0;
            string customerName = string.Empty;
            var transactionTime = businessDate;
            DateTime closedTime = checksumExport.closed_time;
            // One second is taken off the close time before RadiantSOD adjusts it to the business
            // day. A closed_time of 19:09:30 enters the adjustment as 19:09:29.
            closedTime = RadiantSOD.GetAdjustedTransactionTimeForBusinessDay(businessDate, closedTime.AddSeconds(-1));
            // Each record receives this formatted string, not the DateTime, as its end time.
            var endTransactionTime = closedTime.ToString("yyyy-MM-dd HH:mm:ss"); // 2012-07-17 19:09:29
            // Taken from the local clock when the records are built, and identical across all four
            // records.
            var timestamp = DateTime.Now;
            var employeeNumber = string.Empty;
            var isTraining = 0;
            string weatherWindow = null;
            var registerId = 0; // EOD
            var posTransactionVersion = 0;
            long TransactionOwner = 0;
            Int64 dPosTransactionId = 0;
            int serviceType = 0;
            long TransactionId = 0;

            // The header record is added through AddSalesRecord, while the three financial records
            // that follow use Add.
            transactionRecords.AddSalesRecord(new Sales(
                                                    0,
                                                    EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.MenuItem),
                                                    radiantCheckSumTransactionId,
                                                    "EODChecksum",
                                                    entityId,
                                                    transactionType,
                                                    endTransactionTime,
                                                    0,
                                                    0,
                                                    itemId,
                                                    customerName,
                                                    ownerId,
                                                    defaultTenderCode,
                                                    TransactionOwner,
                                                    "EODChecksum",
                                                    serviceType,
                                                    sequenceNo,
                                                    registerId,
                                                    TransactionId,
                                                    ownerId,
                                                    timestamp,
                                                    "EODChecksum",
                                                    radiantLastSumTransactionId,
                                                    posTransactionVersion,
                                                    weatherWindow,
                                                    dPosTransactionId,
                                                    businessDate,
                                                    0,
                                                    0
                                                    ));

            //Total count
            transactionRecords.Add(new Sales(
                                                    0,
                                                    EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.FinancialRecord),
                                                    radiantCheckSumTransactionId,
                                                    EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.RadiantChecksumTotalCount),
                                                    entityId,
                                                    transactionType,
                                                    endTransactionTime,
                                                    1,
                                                    (decimal)checksumExport.tran_count,
                                                    itemId,
                                                    customerName,
                                                    ownerId,
                                                    defaultTenderCode,
                                                    TransactionOwner,
                                                    EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.RadiantChecksumTotalCount),
                                                    serviceType,
                                                    sequenceNo,
                                                    registerId,
                                                    TransactionId,
                                                    ownerId,
                                                    timestamp,
                                                    EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.RadiantChecksumTotalCount),
                                                    radiantLastSumTransactionId,
                                                    posTransactionVersion,
                                                    weatherWindow,
                                                    dPosTransactionId,
                                                    businessDate,
                                                    0,
                                                    0
                                                ));

            //Total amount
            transactionRecords.Add(new Sales(
                                                    0,
                                                    EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.FinancialRecord),
                                                    radiantCheckSumTransactionId,
                                                    EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.RadiantChecksumTotalAmount),
                                                    entityId,
                                                    transactionType,
                                                    endTransactionTime,
                                                    1,
                                                    checksumExport.debit_total,
                                                    itemId,
                                                    customerName,
                                                    ownerId,
                                                    defaultTenderCode,
                                                    TransactionOwner,
                                                    EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.RadiantChecksumTotalAmount),
                                                    serviceType,
                                                    sequenceNo,
                                                    registerId,
                                                    TransactionId,
                                                    ownerId,
                                                    timestamp,
                                                    EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.RadiantChecksumTotalAmount),
                                                    radiantLastSumTransactionId,
                                                    posTransactionVersion,
                                                    weatherWindow,
                                                    dPosTransactionId,
                                                    businessDate,
                                                    0,
                                                    0
                                                ));

            //Validation result
            transactionRecords.Add(new Sales(
                                                    0,
                                                    EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.FinancialRecord),
                                                    radiantCheckSumTransactionId,
                                                    EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.RadiantChecksumValidation),
                                                    entityId,
                                                    transactionType,
                                                    endTransactionTime,
                                                    salesChecksum != null ? salesChecksum.PollCount : 0,
                                                    salesChecksum != null ? salesChecksum.PollAmount : 0,
                                                    itemId,
                                                    customerName,
                                                    ownerId,
                                                    defaultTenderCode,
                                                    (validationStatus ? 1 : 0),
                                                    (validationStatus ? "EODChecksumSuccess" : "EODChecksumFailed"),
                                                    serviceType,
                                                    sequenceNo,
                                                    registerId,
                                                    TransactionId,
                                                    ownerId,
                                                    timestamp,
                                                    EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.RadiantChecksumValidation),
                                                    radiantLastSumTransactionId,
                                                    posTransactionVersion,
                                                    weatherWindow,
                                                    dPosTransactionId,
                                                    businessDate,
                                                    0,
                                                    0
                                                ));


            // The list is returned unsaved; ProcessExportCheckSum passes it to Submit.
            return transactionRecords;
        }

        /// <summary>
        /// Inserts the list as a new record set when no stored row matches its entity, business
        /// date, register, transaction id and sequence number. Otherwise it inserts the list again
        /// under the next version number. A null list does nothing. Any failure is logged with its
        /// original exception, rolled back, and surfaced as an MxException with a generic message.
        /// </summary>
        private void Submit(SalesList transactionRecords)
        {
            // Tracks whether the try block completed; only the catch sets it to false.
            bool result = true;
            SqlTransaction transaction = null;

            if (transactionRecords != null)
            {
                try
                {
                    transaction = DataHelper.BeginTransaction();
                    if (transaction == null)
                    {
                        // Throwing inside the try sends this case through the same catch, rollback
                        // and rethrow path as an insert failure.
                        throw new MxException("Failed to begin SQL transaction. Critical error!");
                    }

                    // The lookup runs inside the same transaction as the insert that follows it.
                    if (null == SalesMainService.GetRecordBySequenceNo(transactionRecords.EntityID, transactionRecords.BusinessDate,
                        transactionRecords.RegisterID, transactionRecords.TransactionID, transactionRecords.SequenceNo, transaction))
                    {
                        SalesMainService.InsertSalesMain(transactionRecords, transaction);
                    }
                    else
                    {
                        int newVersionNo = 0;
                        // Example: if the highest stored version for this transaction is 2, the
                        // increment gives 3, and the list is set to version 3 before the insert.
                        newVersionNo = SalesMainService.GetLastTransactionVersion(transactionRecords.EntityID, transactionRecords.BusinessDate,
                            transactionRecords.RegisterID, transactionRecords.TransactionID, transaction);
                        newVersionNo++;
                        transactionRecords.SetVersionNumber(newVersionNo);
                        SalesMainService.InsertSalesMain(transactionRecords, transaction);
                    }


                }
                catch (Exception ex)
                {
                    MxLogger.LogError(MxLogger.LogCategory.Radiant, "Exception occurred inserting transaction records for EntityID:[{0}]. Exception: {1}",
                        this.EntityId, ex.ToString());
                    result = false;
                }
                finally
                {
                    // Commit and rollback are decided here rather than in the try and catch, so
                    // exactly one of them runs on every path once the list is non-null.
                    if (result)
                    {
                        DataHelper.CommitTransaction(transaction);
                    }
                    else
                    {
                        DataHelper.RollbackTransaction(transaction);
                        // This exception leaves Submit and, because ProcessExportCheckSum does not
                        // catch it, leaves ProcessChecksum as well.
                        throw new MxException("Failed to submit SQL transaction. Critical error!");
                    }
                }
            }
        }

        /// <summary>
        /// Puts the business date into the {0} placeholder of the configured command template and
        /// runs the result through cmd.exe /c. Process.Start returns once the process is launched,
        /// so the command's outcome is neither awaited nor checked. Only a failure to start is
        /// logged, and it is not rethrown.
        /// </summary>
        private void ReexportTLD(DateTime businessDate)
        {
            // In a custom .NET date format the slash stands for the current culture's date
            // separator. Under a culture that uses dots, the placeholder receives dots instead of
            // slashes.
            string tldExportCommand = string.Format(RadiantConfiguration.RadiantTLDReexportCommand, businessDate.ToString("yyyy/MM/dd"));
            try
            {
                Process.Start("cmd.exe", string.Format("/c {0}", tldExportCommand));
                MxLogger.LogInformation(MxLogger.LogCategory.Radiant, "REExport TLD files. Command: [{0}]. ", tldExportCommand);
            }
            catch(Exception ex)
            {
                MxLogger.LogError(MxLogger.LogCategory.Radiant, "Fail to re-export TLD files. Command: [{0}]. Exception: {1}", tldExportCommand, ex.ToString());
            }
        }

    }
}
