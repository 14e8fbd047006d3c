/*
 * Imports pipe-delimited SUS POS exports. DataProcess first reads every payment file into
 * PaymentRecords, then parses each transaction file into sales records built by the item,
 * discount, finance, payment and service helpers, and inserts them through SalesMainService. Each
 * file is archived after processing, into Errors if it threw, and the archive folders are then
 * purged using SUSDaysBeforeObsolete. PaymentRecords, headerRecord and itemRecord live on the
 * instance, so payments and the current header carry over from one file to the next, and the
 * payment-then-transaction order matters.
 */
using RENVATEC.Utilities;
using System;
using System.IO;
using Brinofen.Services.LiveLink;
using Brinofen.POS.SUS.BusinessObjects;
using System.Collections.Generic;
using Brinofen.POS.SUS.Services;
using System.Globalization;
using Brinofen.POS.SUS.BusinessObjects.Custom;
using System.Linq;
using System.Windows.Forms;
using RENVATEC.Utilities.RENVATECUtils;

namespace Brinofen.POS.SUS
{
    public class SUSPOS
    {
        /// <summary>
        /// Grows with every payment line read and is never cleared here, so it spans all payment
        /// files and repeated DataProcess calls on one instance; header lines look up their
        /// customer payments in it.
        /// </summary>
        List<PaymentItemRecord> PaymentRecords = new List<PaymentItemRecord>();

        /// <summary>
        /// Called to process payment and sales files 
        /// </summary>
        /// <param name="entityId"></param>
        public void DataProcess(int entityId)
        {
            // Load all payment files first because their records are used while processing the transaction files
            ProcessPaymentFile(entityId);
            
            // Process all transaction files
            Process(entityId);
        }

        /// <summary>
        /// Both properties persist across files; itemRecord is the last item line read. Discount
        /// lines are built from headerRecord, so they take the transaction they are read in.
        /// </summary>
        BusinessObjects.SalesMain itemRecord { get; set; }
        BusinessObjects.SalesMain headerRecord { get; set; }

        /// <summary>
        /// Works through every matching transaction file in turn; a failure in one file is logged
        /// and does not stop the rest.
        /// </summary>
        private void Process(int entityId)
        {
            // Get all files in the directory indicated by the config
            FileInfo[] files = XMLFilesService.GetXmlFileList(SUSConfiguration.SUSFilePath, SUSConfiguration.SUSFileMask);

            // Check if there are files to process
            if (files == null || files.Length == 0)
            {
                // Returning here also skips the archive purge below, so old archives are only
                // cleaned when at least one new file arrived.
                MxLogger.LogInformation(MxLogger.LogCategory.LiveLink, "No SUS POS files to process");
                return;
            }

            // Process all files
            int success = 0;
            foreach (FileInfo susFile in files)
            {
                var dirName = "Archive";
                try
                {
                    ProcessFile(susFile, entityId);
                    success++;
                    // Pumps the Windows Forms message queue between files so a hosting UI stays
                    // responsive during a long import.
                    Application.DoEvents();
                }
                catch (Exception ex)
                {
                    dirName = "Errors";
                    MxLogger.LogError(MxLogger.LogCategory.LiveLink, "Exception occurred processing SUS POS file: {0} Error: {1}", susFile.FullName, ex.ToString());
                }
                finally
                {
                    // Runs after success and failure alike, archiving the file under Archive or
                    // Errors according to dirName.
                    ManageFiles.ArchiveFile(susFile.FullName, ManageFiles.ArchiveFolderStyle.DateByDayOfWeek, ManageFiles.ArchiveFileNameStyle.DateTimeStamped, dirName);
                }
            }

            // Clean up older archived files
            try
            {
                // Purges the same folder names that were passed to ArchiveFile; a non-numeric
                // SUSDaysBeforeObsolete throws from Convert.ToInt32 and lands in the catch below.
                XMLFilesService.DeleteArchivedXmlFiles(Path.Combine(SUSConfiguration.SUSFilePath, "Archive"), Convert.ToInt32(SUSConfiguration.SUSDaysBeforeObsolete));
                XMLFilesService.DeleteArchivedXmlFiles(Path.Combine(SUSConfiguration.SUSFilePath, "Errors"), Convert.ToInt32(SUSConfiguration.SUSDaysBeforeObsolete));
            }
            catch (Exception ex)
            {
                MxLogger.LogError(MxLogger.LogCategory.LiveLink, "Exception occurred deleting obsolete SUS POS files. Exception: {0}", ex.ToString());
            }
        }

        /// <summary>
        /// Mirrors Process for payment files, but it only fills PaymentRecords; nothing is inserted
        /// from payment files directly.
        /// </summary>
        private void ProcessPaymentFile(int entityId)
        {
            FileInfo[] files = XMLFilesService.GetXmlFileList(SUSConfiguration.SUSPaymentFilePath, SUSConfiguration.SUSPaymentFileMask);

            // Check if there are files to process
            if (files == null || files.Length == 0)
            {
                MxLogger.LogInformation(MxLogger.LogCategory.LiveLink, "No SUS POS Payment files to process");
                return;
            }

            // Process all files
            int success = 0;
            foreach (FileInfo susFile in files)
            {
                // Successful payment files go to ArchivePayments, and failed ones go to the same
                // Errors folder name that transaction files use.
                var dirName = "ArchivePayments";
                try
                {
                    // Records parsed before a failing line stay in PaymentRecords, so a payment
                    // file sent to Errors can still feed later transaction files.
                    ProcessPaymentFile(susFile, entityId);
                    success++;
                    Application.DoEvents();
                }
                catch (Exception ex)
                {
                    dirName = "Errors";
                    MxLogger.LogError(MxLogger.LogCategory.LiveLink, "Exception occurred processing SUS POS Payment file: {0} Error: {1}", susFile.FullName, ex.ToString());
                }
                finally
                {
                    ManageFiles.ArchiveFile(susFile.FullName, ManageFiles.ArchiveFolderStyle.DateByDayOfWeek, ManageFiles.ArchiveFileNameStyle.DateTimeStamped, dirName);
                }
            }

            // Clean up older archived files
            try
            {
                XMLFilesService.DeleteArchivedXmlFiles(Path.Combine(SUSConfiguration.SUSPaymentFilePath, "ArchivePayment"), Convert.ToInt32(SUSConfiguration.SUSDaysBeforeObsolete));
                XMLFilesService.DeleteArchivedXmlFiles(Path.Combine(SUSConfiguration.SUSPaymentFilePath, "ErrorsPayment"), Convert.ToInt32(SUSConfiguration.SUSDaysBeforeObsolete));
            }
            catch (Exception ex)
            {
                MxLogger.LogError(MxLogger.LogCategory.LiveLink, "Exception occurred deleting obsolete SUS POS files. Exception: {0}", ex.ToString());
            }
        }

        /// <summary>
        /// Called to process individual SUS transaction files for the indicated pos location
        /// </summary>
        /// <param name="susFile"></param>
        /// <param name="entityId"></param>
        private void ProcessFile(FileInfo susFile, int entityId)
        {
            StreamReader reader = new StreamReader(susFile.FullName);
            List<string[]> sr = new List<string[]>();
            SalesMainList sales = new SalesMainList();
            try
            {
                // Read all lines and split them into fields
                string line;
                while ((line = reader.ReadLine()) != null)
                {
                    // Fields are addressed by fixed position below; a line with too few fields
                    // throws IndexOutOfRangeException, which fails the whole file.
                    string[] transItems = line.Split(new char[] { '|' });
                    sr.Add(transItems);
                }
                reader.Close();

                
                foreach (var transItems in sr)
                {
                    // Once any header has been seen, every line whose first field is not P is an
                    // item or discount line of the current header. P lines, and all lines before
                    // the first header, become new headers unless field 4 is 2; lines that match
                    // neither branch are skipped.
                    if (headerRecord != null && transItems[0] != "P")
                    {
                        // Positive fields 27 or 28 make the line a discount line instead of an
                        // item. For example, 27 = 150 and 28 = 0 adds one Discount record and no
                        // item, while both positive adds a Discount and a Surprise Promo record.
                        // int.Parse throws on blank values here.
                        if (int.Parse(transItems[27]) > 0 || int.Parse(transItems[28]) > 0)
                        {
                            if (int.Parse(transItems[27]) > 0)
                            {
                                sales.Add(ItemDiscountTransaction.AddItemDiscountTransaction(headerRecord, transItems, entityId, "Discount"));
                            }
                            if (int.Parse(transItems[28]) > 0)
                            {
                                sales.Add(ItemDiscountTransaction.AddItemDiscountTransaction(headerRecord, transItems, entityId, "Surprise Promo"));
                            }
                        }
                        else
                        {
                            // Only plain item lines update itemRecord; discount lines leave it
                            // pointing at the last item.
                            itemRecord = ItemTransaction.AddItemTransaction(headerRecord, transItems, entityId, null);
                            sales.Add(itemRecord);
                        }
                    }
                    else if (transItems[4] != "2")
                    {
                        headerRecord = null;
                        // Field 45 is the register id; headerRecord is replaced before the helpers
                        // below run, so all of them attach to this new header.
                        int registerid = Convert.ToInt32(transItems[45]);
                        headerRecord = MainTransaction.MainHTransaction(transItems, entityId, registerid);
                        sales.Add(headerRecord);
                        // Every header gets a Tax finance record; the records below are added only
                        // when their amount fields are positive.
                        sales.Add(FinanceTransaction.MainFTransaction(headerRecord, transItems, entityId, "Tax", "Tax Payment"));
                        if (int.Parse(transItems[56].Trim()) > 0)
                        {
                            sales.Add(FinanceTransaction.MainFTransaction(headerRecord, transItems, entityId, "Promo", "Surprise Promo"));
                        }
                        if (int.Parse(transItems[58].Trim()) > 0)
                        {
                            sales.Add(FinanceTransaction.MainFTransaction(headerRecord, transItems, entityId, "Discount", "Discount"));
                        }
                        // Unlike the other amount fields, 59 and 60 may be blank; a blank one
                        // counts as zero.
                        if ((transItems[59].Trim() != "" && int.Parse(transItems[59].Trim()) > 0) || (transItems[60].Trim() != "" && int.Parse(transItems[60].Trim()) > 0))
                        {
                            sales.Add(FinanceTransaction.MainFTransaction(headerRecord, transItems, entityId, "Free", "Free"));
                        }
                        if (int.Parse(transItems[50].Trim()) > 0)
                        {
                            sales.Add(FinanceTransaction.MainFTransaction(headerRecord, transItems, entityId, "ServiceCharge", "ServiceCharge"));
                        }
                        if (int.Parse(transItems[51].Trim()) > 0)
                        {
                            sales.Add(FinanceTransaction.MainFTransaction(headerRecord, transItems, entityId, "ServiceChargeTax", "ServiceChargeTax"));
                        }
                        
                        // When both field 50 and field 51 are positive, an extra ServiceCharge
                        // item record is added, and the earliest H record in this file with the
                        // same transaction id has its PollCount raised by one. For example, 50 =
                        // 200 and 51 = 30 yields two finance records, one item record and one
                        // increment.
                        if (int.Parse(transItems[50].Trim()) > 0 && int.Parse(transItems[51].Trim()) > 0)
                        {
                            sales.Add(ItemTransaction.AddItemTransaction(headerRecord, transItems, entityId, "ServiceCharge"));
                            var find = sales.FirstOrDefault(a => a.TransactionId == long.Parse(transItems[2]) && a.RecordType == "H");
                            if (find != null)
                            {
                                find.PollCount++;
                            }
                        }

                        var PaymentRecord = PaymentRecords.FirstOrDefault(a => a.type == "F");
                        // Matches payments by field 2 parsed as Int32 and type C, adding one
                        // payment record per match, and no match adds nothing. A transaction id
                        // beyond Int32 range throws here, although the PollCount lookup above
                        // parses it as long.
                        var CustomerPayments = PaymentRecords.Where(a => a.transactionId == Int32.Parse(transItems[2].Trim()) && a.type == "C").ToList();
                        if (CustomerPayments != null)
                        {
                            foreach (PaymentItemRecord CustomerPayment in CustomerPayments)
                            {
                                sales.Add(PaymentTransaction.PaymentFTransaction(headerRecord, transItems, entityId, CustomerPayment));
                            }
                        }

                        // A non-blank field 13 adds a Cash-Out service record carrying that
                        // trimmed value and a fixed "0".
                        if (!string.IsNullOrEmpty(transItems[13].Trim()))
                        {
                            sales.Add(ServiceTransactions.AddServiceTransaction(headerRecord, transItems, entityId, "Cash-Out", transItems[13].Trim(), "0"));
                        }

                        if (!string.IsNullOrEmpty(transItems[71].Trim()) && !string.IsNullOrEmpty(transItems[81].Trim()))
                        {
                            // The Tendered value is field 81 minus field 71 as a string, so 2000
                            // and 1850 give 150; the record is stamped with the header's PollDate
                            // in invariant culture.
                            var str = Convert.ToString(Convert.ToInt32(transItems[81].Trim()) - Convert.ToInt32(transItems[71].Trim()));
                            sales.Add(ServiceTransactions.AddServiceTransaction(headerRecord, transItems, entityId, "Tendered", headerRecord.PollDate.ToString(CultureInfo.InvariantCulture), str));
                        }
                    }
                }

                Application.DoEvents();
            }
            catch (Exception ex)
            {
                // Rethrowing makes the caller send the file to Errors, and because the insert
                // comes after this block, nothing from a failed file is saved.
                MxLogger.LogError(MxLogger.LogCategory.LiveLink, "Exception occurred reading data from the Transaction file: {0} Error: {1}", susFile.FullName, ex.ToString());
                throw;
            }

            // Insert records
            if ((sales.Any()) && (!Services.SalesMainService.Insert(BusinessObjects.Custom.SalesMain.RemoveInCompleteTransactions(sales))))
            {
                // RemoveInCompleteTransactions filters the list before the insert. A false result
                // is only logged, so the file still counts as processed and goes to Archive.
                MxLogger.LogError(MxLogger.LogCategory.LiveLink, "Transaction records were not saved while processing file: {0}.", susFile.FullName);
            }
        }

        /// <summary>
        /// Maps each line of a payment file to one PaymentItemRecord using fields 0 to 5, 10 and
        /// 11. Blank numeric fields become 0 and a blank time becomes 000000, while non-numeric
        /// values throw.
        /// </summary>
        private void ProcessPaymentFile(FileInfo susPaymentFile, int entityId)
        {
            StreamReader reader = new StreamReader(susPaymentFile.FullName);
            try
            {
                string line;
                while ((line = reader.ReadLine()) != null)
                {
                    string[] transItems = line.Split(new char[] { '|' });
                    var PaymentRecord = new PaymentItemRecord()
                    {
                        serverID = (String.IsNullOrEmpty(transItems[0]) ? 0 : int.Parse(transItems[0])),
                        login = transItems[1],
                        cashierName = transItems[2],
                        type = transItems[3],
                        paymentType = (String.IsNullOrEmpty(transItems[4]) ? 0 : int.Parse(transItems[4])),
                        amount = (String.IsNullOrEmpty(transItems[5]) ? 0 : decimal.Parse(transItems[5])),
                        transactionId = (String.IsNullOrEmpty(transItems[10]) ? 0 : int.Parse(transItems[10])),
                        transactionTime = (String.IsNullOrEmpty(transItems[11]) ? "000000" : transItems[11])
                    };
                    PaymentRecords.Add(PaymentRecord);
                }
                reader.Close();
            }
            catch (Exception ex)
            {
                // Closes the reader on failure as well, releasing the file before the calling loop
                // archives it in its finally block.
                reader.Close();
                MxLogger.LogError(MxLogger.LogCategory.LiveLink, "Exception occurred reading payment data from the Transaction file: {0} Error: {1}", susPaymentFile.FullName, ex.ToString());
                throw;
            }
        }
    }
}
