/*
 * Turns one day of point-of-sale records into grouped sale transactions and inserts them, then can
 * launch an external loader program on the exported files. Process stores the entity ID and then
 * runs nine category passes in a fixed order. Each pass fetches that day's source rows from a
 * service, builds one SaleTransaction per row, and calls Insert once on its own list. Each
 * transaction pairs a header record with detail records. ProcessPaymentRecord is shared by the
 * sale, tender-only and account-tendered passes, and reads the transaction's Refund flag to sign
 * every tender line. LoadData is a separate step, gated by configuration, that starts the loader
 * and can wait for it.
 */
using System;
using System.IO;
using System.Diagnostics;
using System.Threading;
using Brinofen.POS.Breeze.BusinessObjects;
using Brinofen.POS.Breeze.Services;
using Brinofen.POS.Breeze;
using RENVATEC.Utilities;

namespace Brinofen.POS.Breeze
{
    public class BreezePOS
    {
        /// <summary>
        /// Single-letter codes stored in a detail record's RecordType. ProcessSales assigns Item
        /// and Financial from here, while other passes pass the literals "F" and "C", which equal
        /// Financial and Control.
        /// </summary>
        public class RecordType
        {
            public RecordType() { }

            public static string Header = "H";
            public static string Item = "I";
            public static string Financial = "F";
            public static string Control = "C";
            public static string SpeedOfService = "S";
            public static string TimeAttendance = "T";
            public static string Loyalty = "L";
        }

        public enum BreezeType
        {
            Transaction = 0,
            TimeCard = 1,
            DropPayout = 2,
            ShiftOpen = 3,
            ShiftClose = 4,
            NoSale = 5,
            DayClose = 6,
            Order = 7,
            PhysicalInventory = 8
        }

        /// <summary>
        /// DropDuringShift (value 1) is the only member compared in code; any cash drop whose Type
        /// text is not "1" is treated as a final drop.
        /// </summary>
        public enum CashDropType
        {
            DropDuringShift = 1,
            FinalCashDrop = 2
        }

        /// <summary>
        /// Backing field read by every Process method when it stamps headers. A default long is 0,
        /// so calling a Process method directly without first setting EntityID or going through
        /// Process stamps entity 0.
        /// </summary>
        private long _entityID;
        
        public long EntityID
        {
            get
            {
                return _entityID;
            }
            set
            {
                _entityID = value;
            }
        }

        /// <summary>
        /// Schema creation runs on every construction, so it has happened before any Process method
        /// on this instance can insert.
        /// </summary>
        public BreezePOS()
        {
            MxDEMTransactionService.CreateSchema();
        }

        /// <summary>
        /// Calls ProcessSales first and the other eight passes in order. Each pass inserts its own
        /// list before the next pass starts. The return value counts only sale transactions, one
        /// per unique invoice, and leaves out every other category.
        /// </summary>
        public int Process(long entityID, DateTime queryDate)
        {
            _entityID = entityID;

            int saleCount = ProcessSales(queryDate);
            ProcessTenderOnlySales(queryDate);
            ProcessAccountTendered(queryDate);
            ProcessOpEnteredTotal(queryDate);
            ProcessCashDrops(queryDate);
            ProcessPumpEvents(queryDate);
            ProcessShifts(queryDate);
            ProcessNoSales(queryDate);
            ProcessPayInOut(queryDate);

            return saleCount;
        }

        /// <summary>
        /// LoadData
        /// Calls the DEM Loader application to load the generated DEM files
        /// </summary>
        public void LoadData()
        {
            // When the setting is off, nothing runs. Because the loader's boolean result is
            // ignored here, a caller learns of failure only through the log or a TimeoutException.
            if (BreezeConfiguration.BreezeDEMLoaderEnabled)
            {
                ExecuteDEMLoader();
            }
        }

        /// <summary>
        /// ExecuteDEMLoader
        /// Calls the DEMLoader.exe to load the exported DEM files
        /// </summary>
        private bool ExecuteDEMLoader()
        {
            // The result stays true unless a non-timeout exception is caught or the executable
            // name cannot be derived for the wait phase.
            bool success = true;

            // Return if the DEMLoader.exe is not present
            if (!File.Exists(BreezeConfiguration.BreezeDEMLoaderExecutable))
            {
                MxLogger.LogError(MxLogger.LogCategory.DAL, 0, 0, "DEM Loader", null, "DEMLoader not found. Path:[{0}]", BreezeConfiguration.BreezeDEMLoaderExecutable);
                // A missing executable is logged but still reported as success, so the caller does
                // not treat it as a failure.
                return true;
            }

            try
            {
                Process demLoaderProcess = new Process();
                demLoaderProcess.StartInfo.FileName = BreezeConfiguration.BreezeDEMLoaderExecutable;
                demLoaderProcess.StartInfo.UseShellExecute = false;
                demLoaderProcess.StartInfo.CreateNoWindow = true;
                demLoaderProcess.StartInfo.RedirectStandardOutput = false;
                demLoaderProcess.StartInfo.Arguments = BreezeConfiguration.BreezeDEMLoaderArguments;
                demLoaderProcess.Start();
                // Both timeouts are in seconds and are converted to milliseconds. For example, 30
                // becomes WaitForExit(30000). A value of 0 or below skips this wait completely,
                // and the method goes on to the next phase as soon as the process has started.
                if (BreezeConfiguration.BreezeDEMLoaderExecutionTimeout > 0 &&
                    !demLoaderProcess.WaitForExit(BreezeConfiguration.BreezeDEMLoaderExecutionTimeout * 1000))
                {
                    MxLogger.LogError(MxLogger.LogCategory.DAL, 0, 0, "DEM Loader", null, "Timeout expired waiting for DEMLoader.exe to run");
                    demLoaderProcess.Dispose();

                    // This exception is caught by the first catch below, which rethrows it. It
                    // therefore reaches the caller instead of being turned into a false result.
                    throw new TimeoutException("Timeout occurred running DEMLoader");
                }

                demLoaderProcess.Dispose();

                // Second phase: after the started process has exited or been left running, every
                // process on the local machine with the same executable name is waited on. This
                // covers loader instances that are still working.
                if (BreezeConfiguration.BreezeDEMLoaderWaitTimeout > 0)
                {
                    // Wait for DEMLoader to complete processing
                    string appName = Path.GetFileNameWithoutExtension(BreezeConfiguration.BreezeDEMLoaderExecutable);
                    if (String.IsNullOrEmpty(appName))
                    {
                        MxLogger.LogError(MxLogger.LogCategory.DAL, 0, 0, "DEM Loader", null,
                            "Failed to get DEMLoader executable name from path:[{0}]", BreezeConfiguration.BreezeDEMLoaderExecutable);
                        return false;
                    }

                    Process[] processes = System.Diagnostics.Process.GetProcessesByName(appName, Environment.MachineName);
                    // With no matching process left, the loader is taken as finished.
                    if (processes == null || processes.Length == 0)
                    {
                        return true;
                    }

                    foreach (Process process in processes)
                    {
                        if (process != null)
                        {
                            MxLogger.LogInformation(MxLogger.LogCategory.DAL, 0, 0, "DEM Loader", null, 
                                "Waiting for process:[{0}] to complete", process.ProcessName);
                            // Each remaining process gets the full wait timeout separately. Three
                            // such processes could therefore take up to three times the configured
                            // seconds in total.
                            if (!process.WaitForExit(BreezeConfiguration.BreezeDEMLoaderWaitTimeout * 1000))
                            {
                                MxLogger.LogError(MxLogger.LogCategory.DAL, 0, 0, "DEM Loader", null,
                                    "Timeout expired waiting for DEMLoader.exe to complete");
                                throw new TimeoutException("Timeout occurred waiting for DEMLoader to complete");
                            }
                        }
                    }
                }
            }
            catch (TimeoutException te)
            {
                // Rethrown so that timeouts escape the general catch below. Every other exception
                // is logged and turns the result to false.
                throw te;
            }
            catch (Exception ex)
            {
                MxLogger.LogError(MxLogger.LogCategory.DAL, 0, 0, "DEM Loader", null,
                    "Exception occurred running DEMLoader.exe. Exception: {0}", ex.ToString());
                success = false;
            }

            return success;
        }

        /// <summary>
        /// ProcessSales
        /// Processes Sales data and populates the generation tables 
        /// </summary>
        public int ProcessSales(DateTime queryDate)
        {
            // One list collects every sale for the day and is inserted once after all invoices are
            // processed.
            SaleTransactionList saleTransactionList = new SaleTransactionList();

            // Each unique invoice stands for one docket. Its key fields (site, date, time, POS,
            // shift, operator and docket) are used below to load all invoice lines, tenders and
            // account payments of that docket.
            foreach (Invoice sale in InvoiceService.GetUniqueInvoices(queryDate, MxDEMType.Sale))
            {
                SaleTransaction saleTransaction = new SaleTransaction();
                saleTransaction.Type = MxDEMType.Sale;
                saleTransaction.RecordList = new SalesMainRecordList();

                // The header built from the unique invoice also supplies PollAmount, which the
                // Refunds record uses later.
                HeaderRecord headerRecord = new HeaderRecord(sale);
                headerRecord.EntityID = _entityID;
                saleTransaction.Header =
                    new SalesMainRecord(headerRecord);

                #region LOAD all DATA
                InvoiceList invoices =
                    InvoiceService.GetInvoices(sale.Site, sale.Date, sale.Time, sale.POSId, sale.Shift, sale.OperatorID, sale.Docket);

                TenderList tenders =
                    TenderService.GetTenders(sale.Site, sale.Date, sale.Time, sale.POSId, sale.Shift, sale.OperatorID, sale.Docket);

                AcctPaymentList acctPayments =
                    AcctPaymentService.GetAcctPayment(sale.Site, sale.Date, sale.Time, sale.POSId, sale.Shift, sale.OperatorID, sale.Docket);
                #endregion

                // Sums UnitTaxPayClaim over each invoice line that is not skipped, rounding lines
                // included. The total is written as a single Tax record.
                decimal UnitTaxClaim = decimal.Zero;

                foreach (Invoice invoice in invoices)
                {
                    SalesMainRecord salesMainRecord =
                        new SalesMainRecord(saleTransaction.Header, invoice);

                    // For example, a rounding line with PollAmount 0.03 is written as a Financial
                    // "Rounding" record of -0.03. Its RecordType letter is not examined.
                    if (invoice.ProductCode == BreezeConfiguration.BreezeRoundingProductCode)
                    {               
                        // Rounding amounts are processed as a payment (cashback or, in other words, 'minus amount')
                        salesMainRecord.RecordType = RecordType.Financial;
                        salesMainRecord.RecordSubType = "Rounding";
                        salesMainRecord.PollAmount = salesMainRecord.PollAmount * -1;
                    }
                    else
                    {
                        switch (invoice.RecordType)
                        {
                            case "i":
                                salesMainRecord.RecordType = RecordType.Item;
                                break;
                            case "c":
                                salesMainRecord.RecordType = RecordType.Item;
                                // A single "c" line marks the whole docket as a refund. This only
                                // affects tenders because tenders are processed after this loop,
                                // so that order must be kept.
                                saleTransaction.Refund = true;
                                break;
                            case "r":
                                salesMainRecord.RecordType = RecordType.Item;
                                salesMainRecord.RecordSubType = "Return";
                                break;
                            default:
                                MxLogger.LogError(MxLogger.LogCategory.Business, "Record type {0} not defined", invoice.RecordType);
                                // An unknown record type is logged and the line is dropped. The
                                // continue also keeps its tax claim out of UnitTaxClaim.
                                continue;
                        }
                    }

                    UnitTaxClaim += Convert.ToDecimal(invoice.UnitTaxPayClaim);

                    saleTransaction.RecordList.Add(salesMainRecord);
                }

                // Account payment lines are added after the item lines and before the tender
                // lines, which sets their order within the transaction.
                foreach (AcctPayment acctPayment in acctPayments)
                {
                    SalesMainRecord salesMainRecord =
                        new SalesMainRecord(saleTransaction.Header, acctPayment);

                    saleTransaction.RecordList.Add(salesMainRecord);
                }

                // By this point Refund is final, so every tender of a refund docket gets the -1
                // multiplier.
                foreach (Tender tender in tenders)
                {
                    ProcessPaymentRecord(tender, saleTransaction);
                }

                if (saleTransaction.Refund)
                {
                    // The refund marker reuses the header's PollAmount with a count of 1.
                    saleTransaction.RecordList.Add(new SalesMainRecord(saleTransaction.Header, "F", "Refunds", headerRecord.PollAmount, 1));
                }

                // The Tax record is added to every sale, even when the total claim is zero.
                saleTransaction.RecordList.Add(new SalesMainRecord(saleTransaction.Header, "F", "Tax", UnitTaxClaim, 1));

                saleTransactionList.Add(saleTransaction);
            }

            // Nothing from this pass reaches storage until every docket has been built.
            saleTransactionList.Insert();

            // Count of transactions built, which equals the number of unique invoices returned for
            // the date.
            return saleTransactionList.Count;
        }

        /// <summary>
        /// Each tender returned by GetTendersOnly becomes its own TenderOnly transaction. It holds
        /// payment records only, with no item, tax or refund lines.
        /// </summary>
        private void ProcessTenderOnlySales(DateTime queryDate)
        {
            SaleTransactionList saleTransactionList = new SaleTransactionList();

            foreach (Tender tender in TenderService.GetTendersOnly(queryDate))
            {
                SaleTransaction saleTransaction = new SaleTransaction();
                saleTransaction.Type = MxDEMType.TenderOnly;
                saleTransaction.RecordList = new SalesMainRecordList();

                // The header is built straight from the tender, and PollAmount comes from that
                // constructor.
                HeaderRecord headerRecord = new HeaderRecord(tender);
                headerRecord.EntityID = _entityID;
                saleTransaction.Header =
                    new SalesMainRecord(
                    headerRecord);

                // A new transaction's Refund is false, so the tender amounts here keep their sign.
                ProcessPaymentRecord(tender, saleTransaction);

                saleTransactionList.Add(saleTransaction);
            }

            saleTransactionList.Insert();
        }

        /// <summary>
        /// Turns a payment's tender slots into Financial payment records. Any slot with a zero
        /// amount is skipped, and each record uses multiplier -1 when the transaction is a refund,
        /// otherwise 1.
        /// </summary>
        private void ProcessPaymentRecord(IPaymentRecord paymentRecord, SaleTransaction sale)
        {
            // The default covers all nine group 2 positions when PaymentType is empty. A non-empty
            // PaymentType replaces this array with its own characters, padded to at least nine
            // positions in the same way as the default.
            char[] docketClassificationArray = new char[9];
            if (!string.IsNullOrEmpty(paymentRecord.PaymentType))
            {
                // The characters of PaymentType map position by position onto group 2 slots. For
                // example, "ABC" makes slot 2 a "NonCashPaymentB" record, while a string longer
                // than nine keeps its extra characters, which are never read.
                docketClassificationArray = paymentRecord.PaymentType.PadRight(9, '\0').ToCharArray();
            }

            // Group 1 has six fixed slots with fixed names: Cheque, Voucher, Cash, Account, EFTPOS
            // and CashOut.
            if (paymentRecord.TenderGrp1Amt1 != decimal.Zero)
            {
                sale.RecordList.Add(new SalesMainRecord(sale.Header, paymentRecord, paymentRecord.TenderGrp1Amt1, sale.Refund ? -1 : 1, "Cheque"));
            }
            if (paymentRecord.TenderGrp1Amt2 != decimal.Zero)
            {
                sale.RecordList.Add(new SalesMainRecord(sale.Header, paymentRecord, paymentRecord.TenderGrp1Amt2, sale.Refund ? -1 : 1, "Voucher"));
            }
            if (paymentRecord.TenderGrp1Amt3 != decimal.Zero)
            {
                sale.RecordList.Add(new SalesMainRecord(sale.Header, paymentRecord, paymentRecord.TenderGrp1Amt3, sale.Refund ? -1 : 1, "Cash"));
            }
            if (paymentRecord.TenderGrp1Amt4 != decimal.Zero)
            {
                sale.RecordList.Add(new SalesMainRecord(sale.Header, paymentRecord, paymentRecord.TenderGrp1Amt4, sale.Refund ? -1 : 1, "Account"));
            }
            if (paymentRecord.TenderGrp1Amt5 != decimal.Zero)
            {
                sale.RecordList.Add(new SalesMainRecord(sale.Header, paymentRecord, paymentRecord.TenderGrp1Amt5, sale.Refund ? -1 : 1, "EFTPOS"));
            }
            if (paymentRecord.TenderGrp1Amt6 != decimal.Zero)
            {
                // Cash-out is negated before the multiplier is applied. For example, 20.00 of
                // cash-out becomes -20.00, and in a refund the multiplier of -1 is passed
                // alongside it.
                sale.RecordList.Add(new SalesMainRecord(sale.Header, paymentRecord, (paymentRecord.TenderGrp1Amt6 * -1), sale.Refund ? -1 : 1, "CashOut"));
            }

            if (docketClassificationArray != null)
            {
                // The name of each group 2 record is "NonCashPayment" followed by the
                // classification character at the same index as the slot.
                if (paymentRecord.TenderGrp2Amt1 != decimal.Zero && !docketClassificationArray[0].Equals(""))
                {
                    sale.RecordList.Add(new SalesMainRecord(sale.Header, paymentRecord, paymentRecord.TenderGrp2Amt1, sale.Refund ? -1 : 1, string.Format("NonCashPayment{0}", docketClassificationArray[0])));
                }
                if (paymentRecord.TenderGrp2Amt2 != decimal.Zero && !docketClassificationArray[1].Equals(""))
                {
                    sale.RecordList.Add(new SalesMainRecord(sale.Header, paymentRecord, paymentRecord.TenderGrp2Amt2, sale.Refund ? -1 : 1, string.Format("NonCashPayment{0}", docketClassificationArray[1])));
                }
                if (paymentRecord.TenderGrp2Amt3 != decimal.Zero && !docketClassificationArray[2].Equals(""))
                {
                    sale.RecordList.Add(new SalesMainRecord(sale.Header, paymentRecord, paymentRecord.TenderGrp2Amt3, sale.Refund ? -1 : 1, string.Format("NonCashPayment{0}", docketClassificationArray[2])));
                }
                if (paymentRecord.TenderGrp2Amt4 != decimal.Zero && !docketClassificationArray[3].Equals(""))
                {
                    sale.RecordList.Add(new SalesMainRecord(sale.Header, paymentRecord, paymentRecord.TenderGrp2Amt4, sale.Refund ? -1 : 1, string.Format("NonCashPayment{0}", docketClassificationArray[3])));
                }
                if (paymentRecord.TenderGrp2Amt5 != decimal.Zero && !docketClassificationArray[4].Equals(""))
                {
                    sale.RecordList.Add(new SalesMainRecord(sale.Header, paymentRecord, paymentRecord.TenderGrp2Amt5, sale.Refund ? -1 : 1, string.Format("NonCashPayment{0}", docketClassificationArray[4])));
                }
                if (paymentRecord.TenderGrp2Amt6 != decimal.Zero && !docketClassificationArray[5].Equals(""))
                {
                    sale.RecordList.Add(new SalesMainRecord(sale.Header, paymentRecord, paymentRecord.TenderGrp2Amt6, sale.Refund ? -1 : 1, string.Format("NonCashPayment{0}", docketClassificationArray[5])));
                }
                if (paymentRecord.TenderGrp2Amt7 != decimal.Zero && !docketClassificationArray[6].Equals(""))
                {
                    sale.RecordList.Add(new SalesMainRecord(sale.Header, paymentRecord, paymentRecord.TenderGrp2Amt7, sale.Refund ? -1 : 1, string.Format("NonCashPayment{0}", docketClassificationArray[6])));
                }
                if (paymentRecord.TenderGrp2Amt8 != decimal.Zero && !docketClassificationArray[7].Equals(""))
                {
                    sale.RecordList.Add(new SalesMainRecord(sale.Header, paymentRecord, paymentRecord.TenderGrp2Amt8, sale.Refund ? -1 : 1, string.Format("NonCashPayment{0}", docketClassificationArray[7])));
                }
                if (paymentRecord.TenderGrp2Amt9 != decimal.Zero && !docketClassificationArray[8].Equals(""))
                {
                    sale.RecordList.Add(new SalesMainRecord(sale.Header, paymentRecord, paymentRecord.TenderGrp2Amt9, sale.Refund ? -1 : 1,string.Format("NonCashPayment{0}", docketClassificationArray[8])));
                }
            }
        }

        /// <summary>
        /// Each account-tendered payment row becomes one AccTendered transaction whose header
        /// PollAmount is zero.
        /// </summary>
        public void ProcessAccountTendered(DateTime queryDate)
        {
            SaleTransactionList saleTransactionList = new SaleTransactionList();

            foreach (Payments payment in PaymentsService.GetPayments(queryDate, MxDEMType.AccTendered.ToString()))
            {
                SaleTransaction saleTransaction = new SaleTransaction();
                saleTransaction.Type = MxDEMType.AccTendered;
                // This HeaderRecord constructor takes sequence number, docket, entity, POS,
                // operator, date, amount and shift in that order. This differs from the
                // six-argument form used by the other passes.
                saleTransaction.Header = new SalesMainRecord(new HeaderRecord(payment.SequenceNumber,
                                                                        payment.Docket,
                                                                        _entityID,
                                                                        payment.POSId,
                                                                        payment.OperatorID,
                                                                        payment.FullDate,
                                                                        decimal.Zero,
                                                                        payment.Shift));
                saleTransaction.RecordList = new SalesMainRecordList();

                // The entity is already passed to the constructor, and this sets it again on the
                // header.
                saleTransaction.Header.EntityID = _entityID;

                // Payment tender lines come first. The account record built from the payment
                // itself is appended after them.
                ProcessPaymentRecord(payment, saleTransaction);

                saleTransaction.RecordList.Add(new SalesMainRecord(saleTransaction.Header, payment));

                saleTransactionList.Add(saleTransaction);
            }

            saleTransactionList.Insert();
        }

        /// <summary>
        /// Both queries are made with the CashDrop type. Drops during a shift and final drops go
        /// into the same list and are inserted together once.
        /// </summary>
        public void ProcessCashDrops(DateTime queryDate)
        {
            SaleTransactionList saleTransactionList = new SaleTransactionList();
            
            //Process only cashdrop
            ProcessCashDropDetails(saleTransactionList, CashDropService.GetCashDrop(queryDate, MxDEMType.CashDrop));

            //Process only final cashdrop
            ProcessCashDropDetails(saleTransactionList, CashDropService.GetFinalCashDrop(queryDate, MxDEMType.CashDrop));

            saleTransactionList.Insert();
        }

        /// <summary>
        /// Adds one CashDrop transaction per drop to the caller's list without inserting it. The
        /// caller must call Insert.
        /// </summary>
        public void ProcessCashDropDetails(SaleTransactionList saleTransactionList, CashDropList cashDropList)
        {            
            foreach (CashDrop cashDrop in cashDropList)
            {
                SaleTransaction saleTransaction = new SaleTransaction();
                saleTransaction.Type = MxDEMType.CashDrop;
                saleTransaction.Header = new SalesMainRecord(new HeaderRecord(cashDrop));
                saleTransaction.RecordList = new SalesMainRecordList();

                saleTransaction.Header.EntityID = _entityID;

                SalesMainRecord salesMainRecord = new SalesMainRecord(saleTransaction.Header, cashDrop);

                //Check if type of cashdrop if during shift or final shift
                int dropDuringShift = (int)Enum.Parse(typeof(CashDropType), Enum.GetName(typeof(CashDropType), CashDropType.DropDuringShift));
                
                if (cashDrop.Type == dropDuringShift.ToString())
                {
                    salesMainRecord.RecordSubType = "DrawerSkim";
                }
                else
                {
                    // Any Type other than "1", including null or empty, is written as
                    // DrawerSkimFinal.
                    salesMainRecord.RecordSubType = "DrawerSkimFinal";
                }

                saleTransaction.RecordList.Add(salesMainRecord);
                saleTransactionList.Add(saleTransaction);
            }
        }

        public void ProcessOpEnteredTotal(DateTime queryDate)
        {
            SaleTransactionList saleTransactionList = new SaleTransactionList();

            foreach (OpEnteredTotals opEnteredTotals in OpEnteredTotalsService.GetOpEnteredTotals(queryDate, MxDEMType.OpEnteredTotals.ToString()))
            {
                // The flag is reset for each row and only ever set to true by
                // AddOpEnteredTotalValue. It records whether at least one total was non-zero.
                bool opEnteredTotalsHasValue = false;

                SaleTransaction saleTransaction = new SaleTransaction();
                saleTransaction.Type = MxDEMType.OpEnteredTotals;
                // The six-argument HeaderRecord takes operator, POS, sequence number, amount, date
                // and shift. Operator-entered totals carry no amount on the header.
                saleTransaction.Header = new SalesMainRecord(new HeaderRecord(
                    opEnteredTotals.OperatorID,
                    opEnteredTotals.POSId,
                    opEnteredTotals.SequenceNumber,
                    decimal.Zero,
                    opEnteredTotals.FullDate,
                    opEnteredTotals.Shift));
                saleTransaction.RecordList = new SalesMainRecordList();

                saleTransaction.Header.EntityID = _entityID;

                // Cash, Floatin and Floatout are given a count of 1. Every other total uses its
                // own quantity field. Each call adds a record only for a non-zero value.
                AddOpEnteredTotalValue(saleTransaction, opEnteredTotals, "Payment", opEnteredTotals.Cash, 1, "OpEnteredCash", ref opEnteredTotalsHasValue);
                AddOpEnteredTotalValue(saleTransaction, opEnteredTotals, "Payment", opEnteredTotals.Cheques, opEnteredTotals.QtyCheques, "OpEnteredCheques", ref opEnteredTotalsHasValue);
                AddOpEnteredTotalValue(saleTransaction, opEnteredTotals, "Payment", opEnteredTotals.Acct, opEnteredTotals.QtyAcct, "OpEnteredAcct", ref opEnteredTotalsHasValue);
                AddOpEnteredTotalValue(saleTransaction, opEnteredTotals, "Payment", opEnteredTotals.ManEFT, opEnteredTotals.QtyManEFT, "OpEnteredManEFT", ref opEnteredTotalsHasValue);
                AddOpEnteredTotalValue(saleTransaction, opEnteredTotals, "Payment", opEnteredTotals.Crd1Total, opEnteredTotals.QtyCrd1, "OpEnteredCrd1Total", ref opEnteredTotalsHasValue);
                AddOpEnteredTotalValue(saleTransaction, opEnteredTotals, "Payment", opEnteredTotals.Crd2Total, opEnteredTotals.QtyCrd2, "OpEnteredCrd2Total", ref opEnteredTotalsHasValue);
                AddOpEnteredTotalValue(saleTransaction, opEnteredTotals, "Payment", opEnteredTotals.Crd3Total, opEnteredTotals.QtyCrd3, "OpEnteredCrd3Total", ref opEnteredTotalsHasValue);
                AddOpEnteredTotalValue(saleTransaction, opEnteredTotals, "Payment", opEnteredTotals.Crd4Total, opEnteredTotals.QtyCrd4, "OpEnteredCrd4Total", ref opEnteredTotalsHasValue);
                AddOpEnteredTotalValue(saleTransaction, opEnteredTotals, "Payment", opEnteredTotals.Crd5Total, opEnteredTotals.QtyCrd5, "OpEnteredCrd5Total", ref opEnteredTotalsHasValue);
                AddOpEnteredTotalValue(saleTransaction, opEnteredTotals, "Payment", opEnteredTotals.Crd6Total, opEnteredTotals.QtyCrd6, "OpEnteredCrd6Total", ref opEnteredTotalsHasValue);
                AddOpEnteredTotalValue(saleTransaction, opEnteredTotals, "Payment", opEnteredTotals.Crd7Total, opEnteredTotals.QtyCrd7, "OpEnteredCrd7Total", ref opEnteredTotalsHasValue);
                AddOpEnteredTotalValue(saleTransaction, opEnteredTotals, "Payment", opEnteredTotals.Crd8Total, opEnteredTotals.QtyCrd8, "OpEnteredCrd8Total", ref opEnteredTotalsHasValue);
                AddOpEnteredTotalValue(saleTransaction, opEnteredTotals, "Payment", opEnteredTotals.Crd9Total, opEnteredTotals.QtyCrd9, "OpEnteredCrd9Total", ref opEnteredTotalsHasValue);
                AddOpEnteredTotalValue(saleTransaction, opEnteredTotals, "TokenTotal", opEnteredTotals.TokenTotal, opEnteredTotals.QtyToken, "TokenTotal", ref opEnteredTotalsHasValue);
                AddOpEnteredTotalValue(saleTransaction, opEnteredTotals, "Floatin", opEnteredTotals.Floatin, 1, "Floatin", ref opEnteredTotalsHasValue);
                AddOpEnteredTotalValue(saleTransaction, opEnteredTotals, "Floatout", opEnteredTotals.Floatout, 1, "Floatout", ref opEnteredTotalsHasValue);
                AddOpEnteredTotalValue(saleTransaction, opEnteredTotals, "Payment", opEnteredTotals.EFT1, opEnteredTotals.QtyEFT1, "OpEnteredEFT1", ref opEnteredTotalsHasValue);
                AddOpEnteredTotalValue(saleTransaction, opEnteredTotals, "Payment", opEnteredTotals.EFT2, opEnteredTotals.QtyEFT2, "OpEnteredEFT2", ref opEnteredTotalsHasValue);
                AddOpEnteredTotalValue(saleTransaction, opEnteredTotals, "Payment", opEnteredTotals.EFT3, opEnteredTotals.QtyEFT3, "OpEnteredEFT3", ref opEnteredTotalsHasValue);
                AddOpEnteredTotalValue(saleTransaction, opEnteredTotals, "Payment", opEnteredTotals.EFT4, opEnteredTotals.QtyEFT4, "OpEnteredEFT4", ref opEnteredTotalsHasValue);
                AddOpEnteredTotalValue(saleTransaction, opEnteredTotals, "Payment", opEnteredTotals.EFT5, opEnteredTotals.QtyEFT5, "OpEnteredEFT5", ref opEnteredTotalsHasValue);
                AddOpEnteredTotalValue(saleTransaction, opEnteredTotals, "Payment", opEnteredTotals.EFT6, opEnteredTotals.QtyEFT6, "OpEnteredEFT6", ref opEnteredTotalsHasValue);
                AddOpEnteredTotalValue(saleTransaction, opEnteredTotals, "Payment", opEnteredTotals.EFT7, opEnteredTotals.QtyEFT7, "OpEnteredEFT7", ref opEnteredTotalsHasValue);
                AddOpEnteredTotalValue(saleTransaction, opEnteredTotals, "Payment", opEnteredTotals.EFT8, opEnteredTotals.QtyEFT8, "OpEnteredEFT8", ref opEnteredTotalsHasValue);
                AddOpEnteredTotalValue(saleTransaction, opEnteredTotals, "Payment", opEnteredTotals.EFT9, opEnteredTotals.QtyEFT9, "OpEnteredEFT9", ref opEnteredTotalsHasValue);
                AddOpEnteredTotalValue(saleTransaction, opEnteredTotals, "Payment", opEnteredTotals.EFT10, opEnteredTotals.QtyEFT10, "OpEnteredEFT10", ref opEnteredTotalsHasValue);
                AddOpEnteredTotalValue(saleTransaction, opEnteredTotals, "Payment", opEnteredTotals.EFT11, opEnteredTotals.QtyEFT11, "OpEnteredEFT11", ref opEnteredTotalsHasValue);
                
                // The RegisterClose control record is appended to every row, but it alone does not
                // make the row count as having a value.
                saleTransaction.RecordList.Add(new SalesMainRecord(saleTransaction.Header, "C", "RegisterClose", decimal.Zero, 1));
                
                // A row whose totals are all zero is dropped along with its RegisterClose record.
                if (opEnteredTotalsHasValue)
                {
                    saleTransactionList.Add(saleTransaction);
                }
            }

            saleTransactionList.Insert();
        }

        /// <summary>
        /// All three source lists are fetched before any transaction is built, and all three
        /// categories are inserted together once at the end.
        /// </summary>
        public void ProcessPumpEvents(DateTime queryDate)
        {
            SaleTransactionList saleTransactionList = new SaleTransactionList();

            NewMetersList newMetersList =
                MeterReadingsService.GetNewMeters(queryDate, MxDEMType.NewMeters.ToString());
            FuelDeliveryList fuelDeliveryList =
                FuelDeliveryService.GetFuelDelivery(queryDate, MxDEMType.FuelDelivery.ToString());
            PumpTestList pumpTestList =
                PumpTestService.GetPumpTest(queryDate, MxDEMType.PumpTest.ToString());
            
            foreach (NewMeters newMeter in newMetersList)
            {
                SaleTransaction saleTransaction = new SaleTransaction();
                saleTransaction.Type = MxDEMType.NewMeters;
                saleTransaction.Header = new SalesMainRecord(new HeaderRecord(newMeter));
                saleTransaction.RecordList = new SalesMainRecordList();

                saleTransaction.Header.EntityID = _entityID;

                // Each new-meter row yields one record, tagged with the Meter variant of its type.
                saleTransaction.RecordList.Add(new SalesMainRecord(saleTransaction.Header, newMeter, Brinofen.POS.Breeze.BusinessObjects.NewMeters.NewMetersType.Meter));
                saleTransactionList.Add(saleTransaction);
            }

            foreach (FuelDelivery fuelDelivery in fuelDeliveryList)
            {
                SaleTransaction saleTransaction = new SaleTransaction();
                saleTransaction.Type = MxDEMType.FuelDelivery;
                saleTransaction.Header = new SalesMainRecord(new HeaderRecord(
                    fuelDelivery.OperatorID,
                    fuelDelivery.POSId,
                    fuelDelivery.SequenceNumber,
                    decimal.Zero,
                    fuelDelivery.FullDate,
                    fuelDelivery.Shift));
                saleTransaction.RecordList = new SalesMainRecordList();

                saleTransaction.Header.EntityID = _entityID;

                // Up to four tank slots each add a delivery record. The transaction is kept even
                // when every slot is skipped, in which case it holds only its header.
                AddFuelDeliveryValue(saleTransaction, fuelDelivery, fuelDelivery.Qty1, 1, fuelDelivery.Cost1, fuelDelivery.Tank1, fuelDelivery.Fuel1);
                AddFuelDeliveryValue(saleTransaction, fuelDelivery, fuelDelivery.Qty2, 2, fuelDelivery.Cost2, fuelDelivery.Tank2, fuelDelivery.Fuel2);
                AddFuelDeliveryValue(saleTransaction, fuelDelivery, fuelDelivery.Qty3, 3, fuelDelivery.Cost3, fuelDelivery.Tank3, fuelDelivery.Fuel3);
                AddFuelDeliveryValue(saleTransaction, fuelDelivery, fuelDelivery.Qty4, 4, fuelDelivery.Cost4, fuelDelivery.Tank4, fuelDelivery.Fuel4);

                saleTransactionList.Add(saleTransaction);
            }

            foreach (PumpTest pumpTest in pumpTestList)
            {
                SaleTransaction saleTransaction = new SaleTransaction();
                saleTransaction.Type = MxDEMType.PumpTest;
                saleTransaction.Header = new SalesMainRecord(new HeaderRecord(
                    pumpTest.OperatorID,
                    pumpTest.POSId,
                    pumpTest.SequenceNumber,
                    decimal.Zero,
                    pumpTest.FullDate,
                    pumpTest.Shift));
                saleTransaction.RecordList = new SalesMainRecordList();

                saleTransaction.Header.EntityID = _entityID;
                
                // Each pump test yields exactly one detail record built from the row itself.
                saleTransaction.RecordList.Add(new SalesMainRecord(saleTransaction.Header, pumpTest));
                saleTransactionList.Add(saleTransaction);
            }

            
            saleTransactionList.Insert();
        }

        /// <summary>
        /// Start-shift, end-shift and end-of-day rows are each turned into a one-record
        /// transaction. The list is filled in that order and inserted once.
        /// </summary>
        public void ProcessShifts(DateTime queryDate)
        {
            SaleTransactionList saleTransactionList = new SaleTransactionList();

            StartShiftList startShiftList =
                StartShiftService.GetStartShift(queryDate, MxDEMType.StartShift.ToString());
            EndShiftList endShiftList =
                EndShiftService.GetEndShift(queryDate, MxDEMType.EndShift.ToString());
            EndDayList endDayList =
                EndDayService.GetEndDay(queryDate, MxDEMType.EndDay.ToString());

            foreach (StartShift startShift in startShiftList)
            {
                SaleTransaction saleTransaction = new SaleTransaction();
                saleTransaction.Type = MxDEMType.StartShift;
                saleTransaction.Header = new SalesMainRecord(new HeaderRecord(
                    startShift.OperatorID,
                    startShift.POSId,
                    startShift.SequenceNumber,
                    decimal.Zero,
                    startShift.FullDate,
                    startShift.Shift));
                saleTransaction.RecordList = new SalesMainRecordList();

                saleTransaction.Header.EntityID = _entityID;
                
                SalesMainRecord data =
                    new SalesMainRecord(saleTransaction.Header, startShift);

                saleTransaction.RecordList.Add(data);
                saleTransactionList.Add(saleTransaction);
            }

            foreach (EndShift endShift in endShiftList)
            {
                SaleTransaction saleTransaction = new SaleTransaction();
                saleTransaction.Type = MxDEMType.EndShift;
                saleTransaction.Header = new SalesMainRecord(new HeaderRecord(
                    endShift.OperatorID,
                    endShift.POSId,
                    endShift.SequenceNumber,
                    decimal.Zero,
                    endShift.FullDate,
                    endShift.Shift));
                saleTransaction.RecordList = new SalesMainRecordList();

                saleTransaction.Header.EntityID = _entityID;

                SalesMainRecord data =
                    new SalesMainRecord(saleTransaction.Header, endShift);

                saleTransaction.RecordList.Add(data);
                saleTransactionList.Add(saleTransaction);
            }

            foreach (EndDay endDay in endDayList)
            {
                SaleTransaction saleTransaction = new SaleTransaction();
                saleTransaction.Type = MxDEMType.EndDay;
                saleTransaction.Header = new SalesMainRecord(new HeaderRecord(
                    endDay.OperatorID,
                    endDay.POSId,
                    endDay.SequenceNumber,
                    decimal.Zero,
                    endDay.FullDate,
                    endDay.Shift));
                saleTransaction.RecordList = new SalesMainRecordList();

                saleTransaction.Header.EntityID = _entityID;

                SalesMainRecord data = new SalesMainRecord(saleTransaction.Header, endDay);

                saleTransaction.RecordList.Add(data);
                saleTransactionList.Add(saleTransaction);
            }

            saleTransactionList.Insert();
        }

        /// <summary>
        /// No-sale rows and void rows share one list and one insert.
        /// </summary>
        public void ProcessNoSales(DateTime queryDate)
        {
            SaleTransactionList saleTransactionList = new SaleTransactionList();

            NoSaleList noSaleList =
                NoSaleService.GetNoSale(queryDate, MxDEMType.NoSale.ToString());
            VoidsList voids =
                VoidsService.GetVoids(queryDate, MxDEMType.Voids.ToString());

            foreach (NoSale noSale in noSaleList)
            {
                SaleTransaction saleTransaction = new SaleTransaction();
                saleTransaction.Type = MxDEMType.NoSale;
                saleTransaction.Header = new SalesMainRecord(new HeaderRecord(
                    noSale.OperatorID,
                    noSale.POSId,
                    noSale.SequenceNumber,
                    decimal.Zero,
                    noSale.FullDate,
                    noSale.Shift));
                saleTransaction.RecordList = new SalesMainRecordList();

                saleTransaction.Header.EntityID = _entityID;

                // A no-sale carries no value. It is written as a Control record, subtype is the
                // NoSale type name, amount is zero and the count is 1.
                SalesMainRecord salesMainRecord =
                    new SalesMainRecord(saleTransaction.Header, "C", MxDEMType.NoSale.ToString(), decimal.Zero, 1);

                saleTransaction.RecordList.Add(salesMainRecord);
                saleTransactionList.Add(saleTransaction);
            }

            foreach (Voids voidItem in voids)
            {
                SaleTransaction saleTransaction = new SaleTransaction();
                saleTransaction.Type = MxDEMType.Voids;
                // Unlike a no-sale, a void puts its Value on the header as PollAmount.
                saleTransaction.Header = new SalesMainRecord(new HeaderRecord(
                    voidItem.OperatorID,
                    voidItem.POSId,
                    voidItem.SequenceNumber,
                    voidItem.Value,
                    voidItem.FullDate,
                    voidItem.Shift));
                saleTransaction.RecordList = new SalesMainRecordList();

                saleTransaction.Header.EntityID = _entityID;

                SalesMainRecord data =
                    new SalesMainRecord(saleTransaction.Header, voidItem);

                saleTransaction.RecordList.Add(data);
                saleTransactionList.Add(saleTransaction);
            }

            saleTransactionList.Insert();
        }

        /// <summary>
        /// Pay-ins and pay-outs both become a single Financial record whose amount matches the
        /// header amount.
        /// </summary>
        public void ProcessPayInOut(DateTime queryDate)
        {
            SaleTransactionList saleTransactionList = new SaleTransactionList();

            PayInList payInList =
                PayInService.GetPayIn(queryDate, MxDEMType.PayIn.ToString());
            PayOutList payOutList =
                PayOutService.GetPayOut(queryDate, MxDEMType.PayOut.ToString());

            foreach (PayIn payIn in payInList)
            {
                SaleTransaction saleTransaction = new SaleTransaction();
                saleTransaction.Type = MxDEMType.PayIn;
                saleTransaction.Header = new SalesMainRecord(new HeaderRecord(
                    payIn.OperatorID,
                    payIn.POSId,
                    payIn.SequenceNumber,
                    payIn.Amount,
                    payIn.FullDate,
                    payIn.Shift));
                saleTransaction.RecordList = new SalesMainRecordList();

                saleTransaction.Header.EntityID = _entityID;
                
                SalesMainRecord salesMainRecord =
                    new SalesMainRecord(saleTransaction.Header, "F", "PayIn", payIn.Amount, 1);

                saleTransaction.RecordList.Add(salesMainRecord);
                saleTransactionList.Add(saleTransaction);
            }

            foreach (PayOut payOut in payOutList)
            {
                SaleTransaction saleTransaction = new SaleTransaction();
                saleTransaction.Type = MxDEMType.PayOut;
                saleTransaction.Header = new SalesMainRecord(new HeaderRecord(
                    payOut.OperatorID,
                    payOut.POSId,
                    payOut.SequenceNumber,
                    payOut.Amount,
                    payOut.FullDate,
                    payOut.Shift));
                saleTransaction.RecordList = new SalesMainRecordList();

                saleTransaction.Header.EntityID = _entityID;
                
                SalesMainRecord salesMainRecord =
                    new SalesMainRecord(saleTransaction.Header, "F", "PayOut", payOut.Amount, 1);

                saleTransaction.RecordList.Add(salesMainRecord);
                saleTransactionList.Add(saleTransaction);
            }

            saleTransactionList.Insert();
        }

        /// <summary>
        /// Skips zero values. Any non-zero value sets the caller's flag to true and adds a record
        /// with the given subtype, count and name. The flag is never set back to false here.
        /// </summary>
        private void AddOpEnteredTotalValue(SaleTransaction sale, OpEnteredTotals opEnteredTotals, string recordSubType, decimal value, int count, string name, ref bool opEnteredTotalsHasValue)
        {
            if (value == decimal.Zero)
            {
                return;
            }
            else
            {
                opEnteredTotalsHasValue = true;
            }

            sale.RecordList.Add(new SalesMainRecord(sale.Header, opEnteredTotals, recordSubType, value, count, name));
        }

        /// <summary>
        /// Same pattern for a tank dip reading: a zero dip adds nothing, while a non-zero dip sets
        /// the flag and adds a record tagged with its dip number.
        /// </summary>
        private void AddTankDipValue(SaleTransaction sale, TankDips tankDips, int dipValue, int dipNumber, ref bool dipHasValue)
        {
            if (dipValue == 0)
            {
                return;
            }
            else
            {
                dipHasValue = true;
            }

            sale.RecordList.Add(new SalesMainRecord(sale.Header, tankDips, dipValue, dipNumber));
        }

        /// <summary>
        /// Same pattern for a meter reading: a zero meter adds nothing, while a non-zero meter sets
        /// the flag and adds a record tagged with its meter number.
        /// </summary>
        private void AddMeterValue(SaleTransaction sale, MeterReading meterReading, int meterValue, int meterNumber, ref bool meterHasValue)
        {
            if (meterValue == 0)
            {
                return;
            }
            else
            {
                meterHasValue = true;
            }

            sale.RecordList.Add(new SalesMainRecord(sale.Header, meterReading, meterValue, meterNumber));
        }

        /// <summary>
        /// A quantity of exactly 0 is skipped. A null quantity does not compare equal to 0, so it
        /// passes the check and is written as 0 below.
        /// </summary>
        private void AddFuelDeliveryValue(SaleTransaction sale, FuelDelivery fuelDelivery, float? quantity, int tankNumber, decimal cost, short tank, string fuel)
        {
            if (quantity == 0)
            {
                return;
            }

            sale.RecordList.Add(new SalesMainRecord(sale.Header, fuelDelivery, quantity.HasValue ? quantity.Value : 0, tankNumber, cost, tank, fuel));
        }
    }
}
