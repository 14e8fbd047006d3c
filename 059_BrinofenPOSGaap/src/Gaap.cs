/*
 * Reads one business day of POS data from a local database, turns it into Sales rows and queues
 * them for sending. Process drives the flow: it parses the service-type mappings, loads the day
 * row and builds the shift list. For each shift it loads the cashier cashups into
 * CashupsByCashierCode, then writes cashier opens, drawer skims, sales and cashier closes in that
 * order. Skims and sales find shift-and-checkout numbers in that per-shift dictionary, so it must
 * be filled first. A finished day also gets day-end and validation rows and raises
 * ProcessDateEventChanged, and every run ends by releasing all rows still at SyncedDefault.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Diagnostics;
using System.Linq;
using Brinofen.BusinessObjects.Enums;
using Brinofen.BusinessObjects.LiveLink;
using Brinofen.LiveLink.Interface;
using Brinofen.POS.Common;
using Brinofen.POS.Gaap.Models;
using Brinofen.Services.LiveLink;
using MxTypes = Brinofen.BusinessObjects.LiveLink.MxTypes;
using SalesRecordType = Brinofen.BusinessObjects.LiveLink.SalesRecordType;
using Brinofen.BusinessObjects;
using RENVATEC.Utilities;

namespace Brinofen.POS.Gaap
{
    /// <summary>
    /// Parsed mappings stay cached on the instance across Process calls, while CashupsByCashierCode
    /// is replaced on every shift iteration and read by the open, skim, sales and close steps of
    /// that shift.
    /// </summary>
    public class Gaap
    {
        /// <summary>
        /// Day-first format used to put the business day into the day-information and current-shift
        /// queries; the speed-of-service query formats its date differently, as dd-MMM-yyyy with
        /// the invariant culture.
        /// </summary>
        private const string FirebirdDateFormat = "dd.MM.yyyy";
        
        /// <summary>
        /// Passed in the register position when Process checks whether the day-end transaction is
        /// already stored.
        /// </summary>
        internal const int TransactionVersion = 0;
        /// <summary>
        /// Synced value stamped on every Sales row this class builds. MarkReadyToSend later sets
        /// every row still holding it to 0, so rows written by a run that fails midway stay unsent
        /// until a later run reaches MarkReadyToSend.
        /// </summary>
        internal const int SyncedDefault = 100;

        private readonly int entityId;
        /// <summary>
        /// Used by GetDataRows and the cashier query; GetLastDateFromStoreInfo and MarkReadyToSend
        /// call modLiveLink helpers that take no connection string.
        /// </summary>
        private string connectionString;
        /// <summary>
        /// Raw configuration text of Name=Description entries separated by ';', where Name must
        /// parse as a SalesServiceType; read only by PrepareServiceTypeMappings.
        /// </summary>
        private string serviceTypeMappings;
        /// <summary>
        /// Description-to-service-type lookup with case-insensitive keys. It is null until a parse
        /// succeeds and is reset to null when a parse fails, so every Process call retries a failed
        /// configuration.
        /// </summary>
        private Dictionary<string, SalesServiceType> serviceMappings;
        /// <summary>
        /// Sub-type and description of the zero-amount Void record added for each nonzero line of a
        /// void transaction.
        /// </summary>
        private const string VoidReason = "Transaction Void";
        private const string OutOfSaleVoid = "OutOfSaleVoid";
        /// <summary>
        /// Cashups of the shift being processed, keyed by cashier code, each list sorted by start
        /// time. Process replaces it at the top of each shift iteration, before any step that reads
        /// it.
        /// </summary>
        Dictionary<int, IList<GaapCashierLine>> CashupsByCashierCode;

        /// <summary>
        /// Raised by UpdateStoreInfo once a finished day has been written, carrying the Gaap import
        /// type and the business day.
        /// </summary>
        public event ILiveLinkCore.ProcessDateChangedEventEventHandler ProcessDateEventChanged;

        /// <summary>
        /// Only stores the arguments; nothing is parsed or queried until Process runs.
        /// </summary>
        public Gaap(int entityId, string connectionString, string serviceTypeMappings)
        {
            this.entityId = entityId;
            this.connectionString = connectionString;
            this.serviceTypeMappings = serviceTypeMappings;
        }

        /// <summary>
        /// Any exception from the steps below is caught and logged, so the caller gets no signal of
        /// failure, and rows inserted before the failure keep SyncedDefault. A rerun skips opens,
        /// closes and sales already stored under their transaction ids, which lets an unfinished
        /// day be processed repeatedly.
        /// </summary>
        public void Process(DateTime businessDay)
        {
            try
            {
                // An invalid mapping aborts the whole day; each bad entry has already been logged
                // as a warning.
                if (!PrepareServiceTypeMappings())
                {
                    return;
                }

                // A missing day row ends the run after an information log. A failed query looks
                // the same, because GetDataRows then returns no rows and GetDayInformation returns
                // null.
                var dayInformation = GetDayInformation(businessDay);

                if (dayInformation == null)
                {
                    modLiveLink.LogEvent(EventLogEntryType.Information, "No day information found for BusinessDay: {0:dd-MM-yyyy}", businessDay);
                    return;
                }

                // Only a finished day is guarded as a whole: its day-end id, built from node and
                // completion time, is looked up and, if present, nothing else is written.
                // Unfinished days carry on and rely on the per-record existence checks further
                // down.
                if (dayInformation.IsEndOfDay &&  SalesMainService.CheckTransactionExists(entityId, dayInformation.BusinessDay, TransactionVersion, GetEndOfDayTransactionID(dayInformation)))
                {
                    modLiveLink.LogEvent(EventLogEntryType.Information, "GAAP End of Day Marker found and MX EOD already inserted for BusinessDay: {0:dd-MM-yyyy}. This day has already been processed.", businessDay);
                    return;
                }

                // For an unfinished day the list may also hold the still-open shift found past
                // LastShift.
                var shifts = GetShiftsByBusinessDay(dayInformation, businessDay);

                // Shifts are handled one at a time in list order, each completely before the next.
                foreach (var shift in shifts)
                {
                    // Must be rebuilt before the inserts below: opens and closes iterate it, and
                    // skims and sales map a cashier and a time to a shift-and-checkout number
                    // through it. Closes run last, so the one-second EndTime shift they apply
                    // cannot change the skim and sales lookups of the same shift.
                    CashupsByCashierCode = GetCashierRecordsByShift(shift); 

                    //cashierOpens
                    InsertCashierOpensByShift();

                    //cashierDrawerSkims
                    InsertDrawerSkimsByShift(shift);

                    //sales
                    InsertSalesByShift(shift);

                    //cashierCloses
                    InsertCashierClosesByShift();
                }

                // Day-end, validation and the date event happen only for a finished day.
                // Validation rows reuse the day-end transaction id, so they follow InsertEndOfDay.
                if (dayInformation.IsEndOfDay)
                {
                    //EOD
                    InsertEndOfDay(dayInformation);

                    //Reconciliation/PDD Validation
                    InsertDayValidation(dayInformation);

                    //Update StoreInfo Table
                    UpdateStoreInfo(businessDay);
                }

                //Mark as Ready For Sending
                MarkReadyToSend();
            }
            catch (Exception e)
            {
                // Logs the full exception. MarkReadyToSend is skipped on this path, so rows
                // already written stay at SyncedDefault until a later successful run releases
                // them.
                modLiveLink.LogEvent(EventLogEntryType.Error, "GAAP processing failed: {0}", e);
            }
        }

        /// <summary>
        /// Parses serviceTypeMappings once and caches the result. Each ';'-separated entry is split
        /// at its first '=' into an enum name and a description, and the map goes from description
        /// to parsed value. Returns false, and leaves nothing cached, when any entry names an
        /// unknown enum value.
        /// </summary>
        private bool PrepareServiceTypeMappings()
        {
            // A cached map means an earlier call succeeded, because failed parses are never kept.
            if (serviceMappings != null)
            {
                return true;
            }

            // Keys compare case-insensitively, so descriptions read from the POS match the
            // configuration regardless of case; a repeated description keeps the value of its last
            // entry.
            serviceMappings = new Dictionary<string, SalesServiceType>(StringComparer.OrdinalIgnoreCase);

            // Stays true for a null or empty setting, which yields an empty map; every lookup then
            // falls back to the enum's default value.
            var success = true;
            
            //parse the mappings
            foreach (var pairSet in (serviceTypeMappings ?? "").Split(new[] { ';' }, StringSplitOptions.RemoveEmptyEntries))
            {
                // The limit of 2 keeps any further '=' inside the description, e.g. entry "A=b=c"
                // maps key "b=c" from name "A".
                var pair = pairSet.Split(new[] { '=' }, 2);
                // Entries without '=' are skipped without a warning and do not fail the parse.
                if (pair.Length < 2) 
                    continue;
                //verify that the value from config file indeed makes a valid enumType value
                try
                {
                    // Enum.Parse ignores case here and also accepts numeric strings. An unknown
                    // name throws and is caught below; the loop still checks and logs every
                    // remaining entry before the result is decided.
                    serviceMappings[pair[1]] = (SalesServiceType)Enum.Parse(typeof(SalesServiceType), pair[0], true);
                }
                catch (Exception ex)
                {
                    success = false;
                    modLiveLink.LogEvent(EventLogEntryType.Warning, "GAAP service mappings in configuration file are invalid." +
                                 "{0} is not a valid key, (value is {1}), Error: {2}", pair[0], pair[1], ex);
                }
            }

            if (!success)
            {
                // Discarding the partial map forces a full reparse, and fresh warnings, on the
                // next Process call.
                serviceMappings = null;
            }

            return success;
        }

        /// <summary>
        /// Reads LastDate from tbStoreInfo through modLiveLink's default connection and returns it
        /// as dd-MMM-yyyy text. A null LastDate is replaced by a fixed fallback date inside the
        /// SQL. A false return gives an empty string silently; an exception, including Rows[0] on
        /// an empty table, also gives an empty string but is logged.
        /// </summary>
        public static string GetLastDateFromStoreInfo()
        {
            string date;
            try
            {
                var strError = "";
                //Sql Server Connection
                var ds = new DataSet();
                
                if (modLiveLink.RENVATECGeneric_ListAll("Select CONVERT(DATETIME, ISNULL(LastDate, '01-Jan-1900 00:00')) as LastDate from tbStoreInfo ", "tbStoreInfo", ref ds, ref strError))
                {
                    // Only the first row is read; the format string is applied to the DateTime the
                    // SQL conversion produced.
                    date = $"{ds.Tables[0].Rows[0]["LastDate"]:dd-MMM-yyyy}";
                }
                else
                {
                    // If Not Good
                    date = "";
                }
            }
            catch (Exception ex)
            {
                date = "";
                modLiveLink.LogEvent("GetDoneFromtbStoreInfo Error: " + ex.Message, EventLogEntryType.Error);
            }
            return date;
        }



        /// <summary>
        /// Update the LastDate/LastShift field in the StoreInfo Table, Applicability : BackProcessing, Resolves bug 37645,37646
        /// </summary>
        private void UpdateStoreInfo(DateTime businessDay)
        {
            // Writes nothing itself; it raises ProcessDateEventChanged, and with no subscriber
            // nothing happens at all.
            ProcessDateEventChanged?.Invoke(this, new ProcessDateEventArgs(LiveLinkImportType.Gaap, businessDay));
        }

        /// <summary>
        /// Mark All tbSalesMain Records with Synced = 100 to Zero so that they are ready for sending
        /// </summary>
        private void MarkReadyToSend()
        {
            string error = "";
            // The update covers the whole table: any row at SyncedDefault becomes ready, including
            // rows left behind by an earlier failed run.
            var qry = "UPDATE tbSalesMain SET Synced=0 WHERE Synced=" + SyncedDefault;

            // A failed update is only logged; the rows stay at SyncedDefault and are released by
            // the next run that reaches this step.
            if (!modLiveLink.RENVATECGeneric_Execute(qry, ref error))
            {
                modLiveLink.LogEvent(EventLogEntryType.Error, "MarkReadyToSend Error - {0}{1}Query :{2}", error, Environment.NewLine + Environment.NewLine, qry);
            }
        }

        /// <summary>
        /// Loads the day row for businessDay and uses only its first row. Missing columns fall back
        /// to defaults, for example shift 0 and Finalized "F". BusinessDay is stored without its
        /// time so later records and existence checks compare whole days. Returns null when there
        /// is no row, which Process treats as nothing to do.
        /// </summary>
        public GaapDayInformation GetDayInformation(DateTime businessDay)
        {
            //get the Day Information
            var getDayQry = string.Format(Queries.GetDayInfo, businessDay.ToString(FirebirdDateFormat));

            var dataRows = GetDataRows(getDayQry, "DayInformation");

            if (dataRows.Length != 0)
            {
                var row = dataRows[0];

                return new GaapDayInformation
                {
                    FirstShift = row.TryGetValueFromRow("FIRSTSHIFT", 0),
                    LastShift = row.TryGetValueFromRow("LASTSHIFT", 0),
                    Finalized = row.TryGetValueFromRow("FINALIZED", "F"),
                    Node = row.TryGetValueFromRow("NODE", 0),
                    Location = row.TryGetValueFromRow("LOCATION", 0),
                    CompletedOn = row.TryGetValueFromRow("COMPLETE_ON", MxConstants.DATETIME_NULL),
                    BusinessDay = businessDay.Date
                };
            }

            return null;
        }

        /// <summary>
        /// Lists the shifts FirstShift..LastShift of the day with running SequenceNo values,
        /// skipping shift numbers of 0 or below. Example: FirstShift 3 and LastShift 5 give shifts
        /// 3, 4, 5 with SequenceNo 1, 2, 3; FirstShift 0 skips shift 0 and gives shift 1 SequenceNo
        /// 1.
        /// </summary>
        private List<GaapShift> GetShiftsByBusinessDay(GaapDayInformation dayInformation,  DateTime businessDay)
        {
            var shifts = new List<GaapShift>();
            // Time stripped so every GaapShift carries the bare date used in existence checks and
            // records.
            businessDay = businessDay.Date;

            var node = 0;
            var lastShiftRead = 0;
            var sequenceNo = 0;
            int? currentShift = null;

            //get the Shift Information optional when Eod is true
            if (!dayInformation.IsEndOfDay)
            {
                // On an unfinished day the open shift can lie past LastShift, so it is read
                // separately and appended after the loop.
                var getShift = string.Format(Queries.GetCurrentShift, businessDay.ToString(FirebirdDateFormat));
                var shiftRows = GetDataRows(getShift, "Shifts");

                //there will always be one shift, as it has transactions and has not been closed out
                if (shiftRows != null && shiftRows.Length != 0)
                {
                    // A missing SHIFTNUMBER reads as 0, which is not appended when LastShift is 0
                    // or more.
                    currentShift = shiftRows[0].TryGetValueFromRow("SHIFTNUMBER", 0);
                }
            }

            for (var shiftIndex = dayInformation.FirstShift; shiftIndex <= dayInformation.LastShift; shiftIndex++)
            {
                // node starts at 0 and dayInformation.Node never changes inside the loop, so this
                // reset can only run on the first pass, and only when Node is positive.
                if (dayInformation.Node > node)
                {
                    //reset the values
                    node = dayInformation.Node;
                    lastShiftRead = 0;
                    sequenceNo = 0;
                }

                // Shift numbers of 0 or below produce no shift and consume no sequence number.
                if (shiftIndex <= 0) 
                    continue;

                // shiftIndex rises on every pass, so this holds for each kept shift and sequenceNo
                // simply counts the kept shifts.
                if (shiftIndex > lastShiftRead)
                {
                    lastShiftRead = shiftIndex;
                    sequenceNo++;
                }

                var shift = new GaapShift
                {
                    EntityId = entityId,
                    Node = dayInformation.Node,
                    ShiftNumber = shiftIndex,
                    SequenceNo = sequenceNo,
                    BusinessDay = businessDay
                };

                shifts.Add(shift);
            }

            // The open shift is appended only when it lies past LastShift, and LastShift is raised
            // to match. This branch runs only on unfinished days, so the raised value never
            // reaches day validation, which runs only on finished days.
            if (currentShift != null && currentShift > dayInformation.LastShift)
            {
                dayInformation.LastShift = currentShift.Value;
                shifts.Add(new GaapShift
                {
                    EntityId = entityId,
                    Node = dayInformation.Node,
                    ShiftNumber = currentShift.Value,
                    SequenceNo = sequenceNo++,
                    BusinessDay = businessDay
                });
            }

            return shifts;
        }
        
        /// <summary>
        /// Loads this shift's cashier transactions and groups them by cashier. Each row gets
        /// CheckoutNumber 1, 2, 3 and so on per cashier, in the order the query returns rows, and
        /// ShiftAndCheckoutNumber joins the digits of the shift number and the checkout number.
        /// Each cashier's list is then sorted by start time.
        /// </summary>
        private Dictionary<int, IList<GaapCashierLine>> GetCashierRecordsByShift(GaapShift shift)
        {
            // The query is narrowed by node, shift number and the integer code of
            // TransactionTypes.Cashier.
            var getCashierRecords = string.Format(Queries.GetCashierRecords, shift.Node, shift.ShiftNumber, (int)TransactionTypes.Cashier);

            var dataSet = new DataSet();
            var error = string.Empty;

            // A failed query is logged and reported through POSHelper.OnError.
            if (!modLiveLink.RENVATECLocalGeneric_ListAll_MSA(connectionString, getCashierRecords, "CashierRecords", ref dataSet, ref error, true))
            {
                modLiveLink.LogEvent(EventLogEntryType.Error,"GAAP processing failed: {0}", error);
                POSHelper.OnError(entityId, "GAAP Database Error",error, String.Empty);
            }

            var dataRows = dataSet.Tables[0].Select();
            var cashierDetails = new List<GaapCashierLine>();
            // Running count of cashups seen so far per cashier within this shift; it restarts at 1
            // for every shift because the dictionary is local.
            var incrementedCashupNumber=  new Dictionary<int, int>();
            
            foreach (var row in dataRows)
            {
                // A missing CASHIERCODE reads as 0, so all such rows fall into one group under
                // cashier 0.
                var cashierCode = row.TryGetValueFromRow("CASHIERCODE", 0);

                int counter;
                if (incrementedCashupNumber.ContainsKey(cashierCode))
                {
                    counter = incrementedCashupNumber[cashierCode];
                    counter++;
                }
                else
                {
                    counter = 1;
                }

                incrementedCashupNumber[cashierCode] = counter;

                // CheckoutNumber comes from the counter, not from a column. EndTime is kept here
                // because it bounds the time window used by
                // GetShiftAndCheckoutNumberByCashierCodeAndTransactionNumber and stamps the close
                // records.
                var rematerializedGaapCashierLine = new GaapCashierLine
                {
                    CheckoutNumber = counter,
                    EntityId = shift.EntityId,
                    BusinessDay = shift.BusinessDay,
                    CashierCode = cashierCode,
                    CashierName = row.TryGetValueFromRow("CASHIERNAME", ""),
                    Node = shift.Node,
                    ShiftNumber = shift.ShiftNumber,
                    CashupNumber = row.TryGetValueFromRow("CASHUPNUMBER", 0),
                    RegisterNumber = row.TryGetValueFromRow("TILLNUM", 0),
                    PollDate = row.TryGetValueFromRow("STARTTIME", MxConstants.DATETIME_NULL),
                    EndTime = row.TryGetValueFromRow("ENDTIME", MxConstants.DATETIME_NULL),
                    TransactionAmount = row.TryGetValueFromRow("AMOUNT", decimal.Zero),
                    FirstTransaction = row.TryGetValueFromRow("FIRSTTRANSACTION", 0),
                    LastTransaction = row.TryGetValueFromRow("LASTTRANSACTION", 0),
                    Finalized = row.TryGetValueFromRow("FINALIZED", "F"),
                    TransactionNumber = row.TryGetValueFromRow("TRANNUM", 0)
                };

                // Joins the decimal digits and parses them, e.g. shift 12 with checkout 3 gives
                // "123", i.e. 123; shift 2 with checkout 10 gives 210.
                rematerializedGaapCashierLine.ShiftAndCheckoutNumber =long.Parse(string.Join("", rematerializedGaapCashierLine.ShiftNumber.ToString(), rematerializedGaapCashierLine.CheckoutNumber));

                cashierDetails.Add(rematerializedGaapCashierLine);
            }

            // Each group is sorted by PollDate so later lookups can take the first cashup whose
            // window covers a given time.
            return cashierDetails.GroupBy(x => x.CashierCode).ToDictionary(shiftCashupGroup => shiftCashupGroup.Key, 
                                                                                       shiftCashupGroup => (IList<GaapCashierLine>)shiftCashupGroup.OrderBy(x => x.PollDate).ToList());
        }

        /// <summary>
        /// Writes the three open records for every cashup of the current shift, skipping any whose
        /// TransactionId already exists for that day and register, so reruns do not repeat opens.
        /// </summary>
        private void InsertCashierOpensByShift()
        {
            // SelectMany walks the cashiers in dictionary order and, within a cashier, by start
            // time.
            foreach (var gaapCashierLine in CashupsByCashierCode.Keys.SelectMany(cashierCode => CashupsByCashierCode[cashierCode]))
            {
                // Set on the shared line object before its TransactionId is read below; the close
                // pass later sets the same objects to CashierClose.
                gaapCashierLine.CashierAction = CashierAction.CashierOpen;

                // The check matches entity, business day, register and transaction id.
                if (SalesMainService.CheckTransactionExists(entityId, gaapCashierLine.BusinessDay, gaapCashierLine.RegisterNumber, gaapCashierLine.TransactionId))
                {
                    continue;
                }

                SalesMainService.Insert(CreateCashierOpenRecords(gaapCashierLine));
            }
        }

        private void InsertCashierClosesByShift()
        {
            // Only cashups whose IsFinalized is true get close records; the rest are left without
            // a close in this run.
            foreach (var gaapCashierLine in CashupsByCashierCode.Keys.SelectMany(cashierCode => CashupsByCashierCode[cashierCode]).Where(x => x.IsFinalized))
            {
                // Overwrites the CashierOpen action set by the open pass on the same line object.
                gaapCashierLine.CashierAction = CashierAction.CashierClose;

                if (SalesMainService.CheckTransactionExists(entityId, gaapCashierLine.BusinessDay, gaapCashierLine.RegisterNumber, gaapCashierLine.TransactionId))
                {
                    continue;
                }

                SalesMainService.Insert(CreateCashierCloseRecords(gaapCashierLine));
            }
        }

        /// <summary>
        /// Builds a cashier line straight from a query row, without EndTime or CheckoutNumber, and
        /// turns it into the records for the given action. InsertDrawerSkimsByShift calls it with
        /// DrawerSkim.
        /// </summary>
        private List<Sales> CreateCashierRecords(GaapShift shift, DataRow cashierRow, CashierAction action)
        {
            var cashierLine = new GaapCashierLine
                    {
                        CashierAction = action,
                        EntityId = shift.EntityId,
                        BusinessDay = shift.BusinessDay,
                        CashierCode =  cashierRow.TryGetValueFromRow("CASHIERCODE", 0),
                        CashierName = cashierRow.TryGetValueFromRow("CASHIERNAME", ""),
                        CashupNumber =  cashierRow.TryGetValueFromRow("CASHUPNUMBER", 0),
                        Node = shift.Node,
                        ShiftNumber = shift.ShiftNumber,
                        RegisterNumber = cashierRow.TryGetValueFromRow("TILLNUM", 0),
                        PollDate = cashierRow.TryGetValueFromRow("STARTTIME", MxConstants.DATETIME_NULL),
                        TransactionAmount = cashierRow.TryGetValueFromRow("AMOUNT", decimal.Zero),
                        FirstTransaction = cashierRow.TryGetValueFromRow("FIRSTTRANSACTION", 0),
                        LastTransaction = cashierRow.TryGetValueFromRow("LASTTRANSACTION", 0),
                        TransactionNumber = cashierRow.TryGetValueFromRow("TRANNUM", 0)
                    };

            //return the actual salesLine records
            switch (action)
            {
                case CashierAction.CashierOpen:
                    return CreateCashierOpenRecords(cashierLine);
                case CashierAction.CashierClose:
                    return CreateCashierCloseRecords(cashierLine);
                case CashierAction.DrawerSkim:
                    // A skim row's own DATETIME replaces STARTTIME as the poll time. The
                    // shift-and-checkout number is then taken from this cashier's cashup whose
                    // start and end times enclose that moment.
                    cashierLine.PollDate = cashierRow.TryGetValueFromRow("DATETIME", MxConstants.DATETIME_NULL);
                    cashierLine.ShiftAndCheckoutNumber = GetShiftAndCheckoutNumberByCashierCodeAndTransactionNumber(cashierLine.CashierCode, cashierLine.PollDate);
                    return CreateCashierDrawerSkimRecords(cashierLine);
                default:
                    // Any other action throws NotSupportedException, which Process catches and
                    // logs, ending the run.
                    throw new NotSupportedException();
            }
        }

        /// <summary>
        /// Returns a header, an OperatorShift and a CashierOpen record, all with the same
        /// TransactionId and the cashup's start time as poll date; only the OperatorShift record
        /// carries ShiftAndCheckoutNumber.
        /// </summary>
        private List<Sales> CreateCashierOpenRecords(GaapCashierLine cashierLine)
        {
            var records = new List<Sales>();
            //operator event
            records.Add(new Sales(long.MinValue, Sales.GetRecordType(SalesRecordType.Header), cashierLine.TransactionId, "OperatorEvent",
                                            entityId, cashierLine.RegisterNumber, cashierLine.PollDate.ToString("yyyy-MM-dd HH:mm:ss"), 0, decimal.Zero,
                                            cashierLine.CashierCode, cashierLine.CashierName, string.Empty, SyncedDefault, long.MinValue,
                                            string.Empty, 0, 0, 0, decimal.Zero, null, DateTime.Now, "OperatorEvent",
                                            cashierLine.TransactionId, 0, string.Empty, long.MinValue, cashierLine.BusinessDay));

            //operator shift
            records.Add(new Sales(long.MinValue, Sales.GetRecordType(SalesRecordType.Cashier), cashierLine.TransactionId, "OperatorShift",
                                            entityId, cashierLine.RegisterNumber, cashierLine.PollDate.ToString("yyyy-MM-dd HH:mm:ss"),
                                            cashierLine.ShiftAndCheckoutNumber, decimal.Zero, cashierLine.CashierCode, cashierLine.CashierName, string.Empty, 
                                            SyncedDefault, long.MinValue, string.Empty, 0, 0, 0, decimal.Zero, null, DateTime.Now, "OperatorShift",
                                            cashierLine.TransactionId, 0, string.Empty, long.MinValue, cashierLine.BusinessDay));

            records.Add(new Sales(long.MinValue, Sales.GetRecordType(SalesRecordType.Cashier), cashierLine.TransactionId, "CashierOpen",
                                            entityId, cashierLine.RegisterNumber, cashierLine.PollDate.ToString("yyyy-MM-dd HH:mm:ss"), 0, decimal.Zero,
                                            cashierLine.CashierCode, cashierLine.CashierName, string.Empty, SyncedDefault, long.MinValue,
                                            string.Empty, 0, 0, 0, decimal.Zero, null, DateTime.Now, "CashierOpen",
                                            cashierLine.TransactionId, 0, string.Empty, long.MinValue, cashierLine.BusinessDay));

            return records;
        }

        /// <summary>
        /// Same three-record shape as the open records, stamped with the cashup's end time and
        /// ending in a CashierClose record.
        /// </summary>
        private List<Sales> CreateCashierCloseRecords(GaapCashierLine cashierLine)
        {
            var records = new List<Sales>();

            // Adds one second to EndTime on the shared line object itself, so the changed value
            // stays in CashupsByCashierCode for the rest of the shift. Example: an end time of
            // 14:30:00 becomes 14:30:01 in all three records.
            cashierLine.EndTime = cashierLine.EndTime.AddSeconds(1);
            //operator event
            records.Add(new Sales(long.MinValue, Sales.GetRecordType(SalesRecordType.Header), cashierLine.TransactionId, "OperatorEvent",
                                            entityId, cashierLine.RegisterNumber, cashierLine.EndTime.ToString("yyyy-MM-dd HH:mm:ss"), 0, decimal.Zero,
                                            cashierLine.CashierCode, cashierLine.CashierName, string.Empty, SyncedDefault, long.MinValue,
                                            string.Empty, 0, 0, 0, decimal.Zero, null, DateTime.Now, "OperatorEvent",
                                            cashierLine.TransactionId, 0, string.Empty, long.MinValue, cashierLine.BusinessDay));

            //operator shift
            records.Add(new Sales(long.MinValue, Sales.GetRecordType(SalesRecordType.Cashier), cashierLine.TransactionId, "OperatorShift",
                                            entityId, cashierLine.RegisterNumber, cashierLine.EndTime.ToString("yyyy-MM-dd HH:mm:ss"),
                                            cashierLine.ShiftAndCheckoutNumber, decimal.Zero, cashierLine.CashierCode, cashierLine.CashierName, string.Empty, 
                                            SyncedDefault, long.MinValue, string.Empty, 0, 0, 0, decimal.Zero, null, DateTime.Now, "OperatorShift",
                                            cashierLine.TransactionId, 0, string.Empty, long.MinValue, cashierLine.BusinessDay));

            records.Add(new Sales(long.MinValue, Sales.GetRecordType(SalesRecordType.Cashier), cashierLine.TransactionId, "CashierClose",
                                            entityId, cashierLine.RegisterNumber, cashierLine.EndTime.ToString("yyyy-MM-dd HH:mm:ss"), 0, decimal.Zero,
                                            cashierLine.CashierCode, cashierLine.CashierName, string.Empty, SyncedDefault, long.MinValue,
                                            string.Empty, 0, 0, 0, decimal.Zero, null, DateTime.Now, "CashierClose",
                                            cashierLine.TransactionId, 0, string.Empty, long.MinValue, cashierLine.BusinessDay));

            return records;
        }

        /// <summary>
        /// Returns a FinancialEvent header, an OperatorShift record and a DrawerSkim tender record,
        /// all stamped with the skim's own time.
        /// </summary>
        private List<Sales> CreateCashierDrawerSkimRecords(GaapCashierLine cashierLine)
        {
            var records = new List<Sales>();
            //operator event
            records.Add(new Sales(long.MinValue, Sales.GetRecordType(SalesRecordType.Header), cashierLine.TransactionId, "FinancialEvent",
                                    entityId, cashierLine.RegisterNumber, cashierLine.PollDate.ToString("yyyy-MM-dd HH:mm:ss"), 1, decimal.Zero,
                                    cashierLine.CashierCode, cashierLine.CashierName, string.Empty, SyncedDefault, long.MinValue,
                                    string.Empty, 0, 0, 0, decimal.Zero, null, DateTime.Now, "FinancialEvent",
                                    cashierLine.TransactionId, 0, string.Empty, long.MinValue, cashierLine.BusinessDay));

            records.Add(new Sales(long.MinValue, Sales.GetRecordType(SalesRecordType.Cashier), cashierLine.TransactionId, "OperatorShift",
                                            entityId, cashierLine.RegisterNumber, cashierLine.PollDate.ToString("yyyy-MM-dd HH:mm:ss"),
                                            cashierLine.ShiftAndCheckoutNumber, decimal.Zero, cashierLine.CashierCode, cashierLine.CashierName, string.Empty, 
                                            SyncedDefault, long.MinValue, string.Empty, 0, 0, 0, decimal.Zero, null, DateTime.Now, "OperatorShift",
                                            cashierLine.TransactionId, 0, string.Empty, long.MinValue, cashierLine.BusinessDay));

            // The tender record has count 1 and the row's AMOUNT as its amount; its sub-type and
            // description both come from the DrawerSkim enum label.
            records.Add(new Sales(long.MinValue, Sales.GetRecordType(SalesRecordType.Tender), cashierLine.TransactionId, GetRecordType(FinancialRecordSubType.DrawerSkim), entityId,
                                cashierLine.RegisterNumber, cashierLine.PollDate.ToString("yyyy-MM-dd HH:mm:ss"), 1, cashierLine.TransactionAmount,
                                cashierLine.CashierCode, cashierLine.CashierName, string.Empty, SyncedDefault, long.MinValue,
                                string.Empty, 0, 0, 0, decimal.Zero, null, DateTime.Now, GetRecordType(FinancialRecordSubType.DrawerSkim),
                                cashierLine.TransactionId, 0, string.Empty, long.MinValue, cashierLine.BusinessDay));

            return records;
        }

        /// <summary>
        /// Finds the cashup covering transactionTime for this cashier: the first by start time with
        /// PollDate &lt;= time &lt;= EndTime. If no window covers it, the cashier's latest-starting
        /// cashup is used. Example: cashups 09:00–12:00 numbered 21 and 13:00–17:00 numbered 22; a
        /// sale at 10:00 gets 21, one at 12:30 falls back to 22.
        /// </summary>
        private long GetShiftAndCheckoutNumberByCashierCodeAndTransactionNumber(int cashierCode, DateTime transactionTime)
        {
            IList<GaapCashierLine> gaapCashierLines;

            // Lists built by GroupBy always hold at least one line, so Last() below cannot throw.
            if (CashupsByCashierCode.TryGetValue(cashierCode, out gaapCashierLines))
            {
                var gaapCashierLine = gaapCashierLines.FirstOrDefault(gaapCashierLine => transactionTime >= gaapCashierLine.PollDate && transactionTime <= gaapCashierLine.EndTime);
                
                return gaapCashierLine != null 
                       ? gaapCashierLine.ShiftAndCheckoutNumber
                       : gaapCashierLines.Last().ShiftAndCheckoutNumber;
            }
            
            // An unknown cashier is reported rather than thrown, and callers still write their
            // records with 0.
            POSHelper.OnError(entityId, "Error Retrieving Shift and Checkout Number", "Could not retrieve CashierLine from Cashups Dictionary", string.Empty);
            
            return 0;
        }

        /// <summary>
        /// Runs one query per shift; each skim row becomes its own three-record batch and is
        /// inserted without the existence check used for opens, closes and sales.
        /// </summary>
        private void InsertDrawerSkimsByShift(GaapShift shift)
        {
            var getDrawerSkims = string.Format(Queries.GetDrawerSkims, shift.Node, shift.ShiftNumber);
            var drawerSkims = GetDataRows(getDrawerSkims, "DrawerSkims");

            foreach (var row in drawerSkims)
            {
                SalesMainService.Insert(CreateCashierRecords(shift, row, CashierAction.DrawerSkim));
            }
        }

        /// <summary>
        /// Emits one Tender record per nonzero tender field, in a fixed order: cash, card, cheque,
        /// travellers cheque, account, debit card, staff meal, voucher, then the five miscellaneous
        /// tenders. All but staff meal use the CashTender sub-type with count 1, told apart by the
        /// label in the last argument. Negative amounts pass the != 0 test and are written too.
        /// </summary>
        private List<Sales> CreatePaymentRecords(GaapSalesHeader salesHeader)
        {
            var records = new List<Sales>();

            if (salesHeader.CashTendered != decimal.Zero)
            {
                records.Add(salesHeader.CreateSalesRecord(SalesRecordType.Tender, GetRecordType(FinancialRecordSubType.CashTender),
                    GetRecordType(FinancialRecordSubType.CashTender), null, 1, salesHeader.CashTendered, 0, GetRecordType(PaymentType.Cash)));
            }

            if (salesHeader.CardTendered != decimal.Zero)
            {
                // The card label comes from casting the integer CARDTYPE to CardType.
                records.Add(salesHeader.CreateSalesRecord(SalesRecordType.Tender, GetRecordType(FinancialRecordSubType.CashTender),
                    GetRecordType(FinancialRecordSubType.CashTender), null, 1, salesHeader.CardTendered, 0, GetRecordType((CardType)salesHeader.CardType)));
            }

            if (salesHeader.ChequeTendered != decimal.Zero)
            {
                // Cheques are labelled with the header's service-type description when it has one,
                // otherwise with the Cash payment label.
                records.Add(salesHeader.CreateSalesRecord(SalesRecordType.Tender, GetRecordType(FinancialRecordSubType.CashTender),
                    GetRecordType(FinancialRecordSubType.CashTender), null, 1, salesHeader.ChequeTendered, 0, string.IsNullOrEmpty(salesHeader.ServiceTypeDescription) ? GetRecordType(PaymentType.Cash) : salesHeader.ServiceTypeDescription));
            }

            if (salesHeader.TravellersChequeTendered != decimal.Zero)
            {
                records.Add(salesHeader.CreateSalesRecord(SalesRecordType.Tender, GetRecordType(FinancialRecordSubType.CashTender),
                    GetRecordType(FinancialRecordSubType.CashTender), null, 1, salesHeader.TravellersChequeTendered, 0,
                    GetRecordType(PaymentType.TravellersCheque)));
            }

            if (salesHeader.AccountTendered != decimal.Zero)
            {
                records.Add(salesHeader.CreateSalesRecord(SalesRecordType.Tender, GetRecordType(FinancialRecordSubType.CashTender),
                    GetRecordType(FinancialRecordSubType.CashTender), null, 1, salesHeader.AccountTendered, 0, GetRecordType(PaymentType.Account)));
            }

            if (salesHeader.DebitCardTendered != decimal.Zero)
            {
                records.Add(salesHeader.CreateSalesRecord(SalesRecordType.Tender, GetRecordType(FinancialRecordSubType.CashTender),
                    GetRecordType(FinancialRecordSubType.CashTender), null, 1, salesHeader.DebitCardTendered, 0, GetRecordType(PaymentType.DebitCard)));
            }

            // Staff meals are written as a Discount carrying the StaffMeal label instead of a
            // CashTender record.
            if (salesHeader.StaffMealTendered != decimal.Zero)
            {
                records.Add(salesHeader.CreateSalesRecord(SalesRecordType.Tender, "Discount",
                    "Discount", null, 1, salesHeader.StaffMealTendered, 0, GetRecordType(PaymentType.StaffMeal)));
            }

            if (salesHeader.VoucherTendered != decimal.Zero)
            {
                records.Add(salesHeader.CreateSalesRecord(SalesRecordType.Tender, GetRecordType(FinancialRecordSubType.CashTender),
                    GetRecordType(FinancialRecordSubType.CashTender), null, 1, salesHeader.VoucherTendered, 0, GetRecordType(PaymentType.Voucher)));
            }

            if (salesHeader.Misc1Tendered != decimal.Zero)
            {
            // Miscellaneous tenders are labelled with their own description columns, which default
            // to empty text.
            records.Add(salesHeader.CreateSalesRecord(SalesRecordType.Tender, GetRecordType(FinancialRecordSubType.CashTender), 
                GetRecordType(FinancialRecordSubType.CashTender), null, 1, salesHeader.Misc1Tendered, 0, salesHeader.Misc1Description));
            }

            if (salesHeader.Misc2Tendered != decimal.Zero)
            {
                records.Add(salesHeader.CreateSalesRecord(SalesRecordType.Tender, GetRecordType(FinancialRecordSubType.CashTender), 
                    GetRecordType(FinancialRecordSubType.CashTender), null, 1, salesHeader.Misc2Tendered, 0, salesHeader.Misc2Description));
            }

            if (salesHeader.Misc3Tendered != decimal.Zero)
            {
                records.Add(salesHeader.CreateSalesRecord(SalesRecordType.Tender, GetRecordType(FinancialRecordSubType.CashTender), 
                    GetRecordType(FinancialRecordSubType.CashTender), null, 1, salesHeader.Misc3Tendered, 0, salesHeader.Misc3Description));
            }

            if (salesHeader.Misc4Tendered != decimal.Zero)
            {
                records.Add(salesHeader.CreateSalesRecord(SalesRecordType.Tender, GetRecordType(FinancialRecordSubType.CashTender), 
                    GetRecordType(FinancialRecordSubType.CashTender), null, 1, salesHeader.Misc4Tendered, 0, salesHeader.Misc4Description));
            }

            if (salesHeader.Misc5Tendered != decimal.Zero)
            {
                records.Add(salesHeader.CreateSalesRecord(SalesRecordType.Tender, GetRecordType(FinancialRecordSubType.CashTender), 
                    GetRecordType(FinancialRecordSubType.CashTender), null, 1, salesHeader.Misc5Tendered, 0, salesHeader.Misc5Description));
            }

            return records;
        }

        /// <summary>
        /// For each header of the shift, builds the transaction records, then the line records,
        /// then the speed-of-service records, and inserts the transaction as one batch. A header
        /// already stored is skipped, so a rerun of the same shift writes only new transactions.
        /// </summary>
        private void InsertSalesByShift(GaapShift shift)
        {
            //get sales headers for shift
            var salesHeaders = GetSalesHeadersByShift(shift);

            foreach (var salesHeader in salesHeaders)
            {
                var records = new List<Sales>();

                //check for an existing record
                if (SalesMainService.CheckTransactionExists(entityId, shift.BusinessDay, salesHeader.RegisterNumber, salesHeader.TransactionId))
                {
                    continue;
                }

                // With GaapCheckDuplicateWithOldTransactionId on, a transaction already stored
                // under its OldTransactionId also counts as present.
                if (LiveLinkConfiguration.GaapCheckDuplicateWithOldTransactionId && SalesMainService.CheckTransactionExists(entityId, shift.BusinessDay, salesHeader.RegisterNumber, salesHeader.OldTransactionId))
                {
                    continue;
                }

                //get sales lines for transaction
                var salesLines = GetSalesLinesForSalesHeader(salesHeader);

                var transactionRecords = CreateTransactionSalesRecords(salesHeader);

                var itemRecords = CreateLineItemsForTransaction(salesLines);

                records.AddRange(transactionRecords);

                records.AddRange(itemRecords);

                // Void transactions get no speed-of-service records.
                if (!salesHeader.IsVoid)
                {
                    // Speed of service is looked up by the shift's business day and the header's
                    // original transaction number.
                    var spsRecords = CreateSpeedOfServiceRecords(salesHeader, shift.BusinessDay);
                    records.AddRange(spsRecords);
                }

                SalesMainService.Insert(records, false);
            }
        }

        /// <summary>
        /// Runs the header query for the shift's node and number and maps each row, with defaults
        /// for missing columns such as one cover and service type id 1. A failed query or no rows
        /// give an empty list.
        /// </summary>
        private List<GaapSalesHeader> GetSalesHeadersByShift(GaapShift shift)
        {
            var getSalesHeadersQuery = string.Format(Queries.GetSalesHeaders, shift.Node, shift.ShiftNumber);
            var dataRows = GetDataRows(getSalesHeadersQuery, "SalesPerShift");

            if (dataRows == null || dataRows.Length == 0)
            {
                return new List<GaapSalesHeader>();
            }

            var salesHeaders = new List<GaapSalesHeader>();

            foreach (var row in dataRows)
            {
                var salesHeader = new GaapSalesHeader
                {
                    Shift = shift,
                    HeaderIndex = row.TryGetValueFromRow("HEADERINDEX", 0),
                    CashierCode = row.TryGetValueFromRow("CASHIERCODE", 0),
                    CashierName = row.TryGetValueFromRow("CASHIERNAME", ""),
                    RegisterNumber = row.TryGetValueFromRow("TILLNUM", 0),
                    PollDate = row.TryGetValueFromRow("DATETIME", MxConstants.DATETIME_NULL),
                    TransactionAmount = row.TryGetValueFromRow("TRANTOTAL", decimal.Zero),
                    TransactionTax = row.TryGetValueFromRow("TRANTAX", decimal.Zero),
                    ServiceTypeId = row.TryGetValueFromRow("SERVICETYPEID", 1), // default to sit
                    ServiceTypeDescription = row.TryGetValueFromRow("SERVICETYPEDESCRIPTION", ""),
                    NonTurnoverSales = row.TryGetValueFromRow("NONTURNOVERSALE", ""),
                    Covers = row.TryGetValueFromRow("COVERS", 1),
                    SaleRounding = row.TryGetValueFromRow("SALEROUNDING", decimal.Zero),
                    VoidTotal = row.TryGetValueFromRow("VOIDTOTAL", decimal.Zero),
                    Gratuity = row.TryGetValueFromRow("GRATUITY", decimal.Zero),
                    PaidoutAmount = row.TryGetValueFromRow("PAIDOUTAMT", decimal.Zero),
                    PayoutCode = row.TryGetValueFromRow("PAYOUTCODE", ""),
                    Location = row.TryGetValueFromRow("LOCATION", 0),
                    CashTendered = row.TryGetValueFromRow("CASHTENDER", decimal.Zero),
                    CardTendered = row.TryGetValueFromRow("CARDTENDER", decimal.Zero),
                    ChequeTendered = row.TryGetValueFromRow("CHEQUETENDER", decimal.Zero),
                    TravellersChequeTendered = row.TryGetValueFromRow("TRAVELLERSCHEQ", decimal.Zero),
                    AccountTendered = row.TryGetValueFromRow("ACCOUNTTENDER", decimal.Zero),
                    DebitCardTendered = row.TryGetValueFromRow("DEBITCARDTENDER", decimal.Zero),
                    StaffMealTendered = row.TryGetValueFromRow("STAFFMEALTENDER", decimal.Zero),
                    VoucherTendered = row.TryGetValueFromRow("VOUCHERTENDER", decimal.Zero),
                    Misc1Tendered = row.TryGetValueFromRow("MISCTENDER", decimal.Zero),
                    Misc2Tendered = row.TryGetValueFromRow("MISCELLANEOUS2", decimal.Zero),
                    Misc3Tendered = row.TryGetValueFromRow("MISCELLANEOUS3", decimal.Zero),
                    Misc4Tendered = row.TryGetValueFromRow("MISCELLANEOUS4", decimal.Zero),
                    Misc5Tendered = row.TryGetValueFromRow("MISCELLANEOUS5", decimal.Zero),
                    Misc1Description = row.TryGetValueFromRow("MISC1DESCR", ""),
                    Misc2Description = row.TryGetValueFromRow("MISC2DESCR", ""),
                    Misc3Description = row.TryGetValueFromRow("MISC3DESCR", ""),
                    Misc4Description = row.TryGetValueFromRow("MISC4DESCR", ""),
                    Misc5Description = row.TryGetValueFromRow("MISC5DESCR", ""),
                    Discount = row.TryGetValueFromRow("DISCOUNTSGIVEN", decimal.Zero),
                    CardType = row.TryGetValueFromRow("CARDTYPE", 0),
                    HeaderType = (int)row.TryGetValueFromRow("HEADERTYPE", SalesHeaderTypes.Normal),
                    OriginalTransactionNumber = row.TryGetValueFromRow("ORGTRANNUM", 0),
                    OriginalRegisterNumber = row.TryGetValueFromRow("ORGTILLNUM", 0),
                    DocketNumber = row.TryGetValueFromRow("DOCKETNUM", "")
                };

                //if this is a NonTurnoverSale then 0 it out the transactionAmount
                if (salesHeader.IsNonTurnoverSale)
                {
                    // Non-turnover sales keep their tender amounts but report zero turnover;
                    // GetSalesLinesForSalesHeader zeroes their line amounts the same way.
                    salesHeader.TransactionAmount = decimal.Zero;
                }

                salesHeaders.Add(salesHeader);
            }

            return salesHeaders;
        }

        /// <summary>
        /// Builds the records describing a whole transaction. Three are always written: a Sales
        /// header (count 0 and zero amount and tax when void), an OperatorShift record with the
        /// shift-and-checkout number found by cashier and time, and a service-type tender record.
        /// </summary>
        private List<Sales> CreateTransactionSalesRecords(GaapSalesHeader salesHeader)
        {
            var records = new List<Sales>();

            // Looked up by cashier and poll time among the current shift's cashups; 0 when the
            // cashier has none.
            var shiftAndCheckoutNumber = GetShiftAndCheckoutNumberByCashierCodeAndTransactionNumber(salesHeader.CashierCode, salesHeader.PollDate);
            
            SalesServiceType mappedValue;

            // serviceMappings is not null here because Process returns when parsing fails. A
            // description missing from the map leaves mappedValue at the enum's default value 0,
            // which then feeds both the header and the service-type record.
            serviceMappings.TryGetValue(salesHeader.ServiceTypeDescription, out mappedValue);

            // Transaction Details sales record            
            records.Add(salesHeader.CreateSalesRecord(SalesRecordType.Header, "Sales",
                Sales.GetRecordType(SalesRecordType.Header), null, salesHeader.IsVoid ? 0 : 1,
                salesHeader.IsVoid ? decimal.Zero : salesHeader.TransactionAmount, 0, null, null, (int)mappedValue, 0, salesHeader.IsVoid ? decimal.Zero : salesHeader.TransactionTax, salesHeader.ServiceTypeDescription));

            // POS Register Detail sales record            
            records.Add(salesHeader.CreateSalesRecord(SalesRecordType.Cashier, "OperatorShift", "OperatorShift", null,
                                                        shiftAndCheckoutNumber, shiftAndCheckoutNumber, 0));

            // POS Service, Type of sales sales record
            records.Add(salesHeader.CreateSalesRecord(SalesRecordType.Tender, GetRecordType(FinancialRecordSubType.ServiceType), GetRecordType(FinancialRecordSubType.ServiceType), null,
                1, salesHeader.IsVoid ? decimal.Zero : salesHeader.TransactionAmount, (int)mappedValue, GetRecordType(mappedValue)));

            // Void transactions stop after the first three records; covers, rounding, tenders,
            // tax, tips, discount and docket below apply only to non-void ones. The rounding
            // record that follows has count 1 only when SaleRounding is nonzero.
            if (salesHeader.IsVoid)
            {
                return records;
            }
            
            // Transaction Details covers sales record            
            records.Add(salesHeader.CreateSalesRecord(SalesRecordType.Tender,
                GetRecordType(FinancialRecordSubType.Covers), GetRecordType(FinancialRecordSubType.Covers), null, salesHeader.Covers, decimal.Zero, 0));
            
            // Transaction Details sales record rounding            
            records.Add(salesHeader.CreateSalesRecord(SalesRecordType.Tender,
                GetRecordType(FinancialRecordSubType.Round), GetRecordType(FinancialRecordSubType.Round), null, salesHeader.SaleRounding != decimal.Zero ? 1 : 0, salesHeader.SaleRounding, 0));

            //fetch the payment records
            var paymentRecords = CreatePaymentRecords(salesHeader);

            // A non-turnover sale writes only its first tender, with that tender's amount and
            // label, as a single Discount record and then returns, so it gets no tax, tip,
            // header-discount or docket records. Example: a cash tender of 12.50 becomes a
            // Discount of 12.50 with the Cash label; with no nonzero tender nothing is added.
            if (salesHeader.IsNonTurnoverSale)
            {
                if (paymentRecords.Any())
                {
                    records.Add(salesHeader.CreateSalesRecord(SalesRecordType.Tender,
                        "Discount", "Discount", null, 1, paymentRecords.FirstOrDefault().PollAmount, 0, paymentRecords.FirstOrDefault().PLUCode));
                }
                return records;
            }

            // Tenders precede the tax record, which follows even when the tax is zero.
            records.AddRange(paymentRecords);

            // Transaction Details Tax sales record            
            records.Add(salesHeader.CreateSalesRecord(SalesRecordType.Tender,
                GetRecordType(FinancialRecordSubType.TaxOnSales), GetRecordType(FinancialRecordSubType.TaxOnSales), null, 1, salesHeader.TransactionTax, 0));

            // Transaction Details Gratuity sales record            
            if (salesHeader.Gratuity > decimal.Zero)
            {
                // Only a positive gratuity produces a tips record.
                records.Add(salesHeader.CreateSalesRecord(SalesRecordType.Tender,
                    GetRecordType(FinancialRecordSubType.Tips), GetRecordType(FinancialRecordSubType.Tips), null, 1, salesHeader.Gratuity, 0));
            }

            //item level discounts will be handled in line items
            if (!LiveLinkConfiguration.GaapItemLevelDiscounts && salesHeader.Discount > decimal.Zero)
            {
                // A header discount is written only when item-level discounts are off and the
                // total is positive, labelled with the configured GaapDiscountName.
                records.Add(salesHeader.CreateSalesRecord(SalesRecordType.Tender,
                        "Discount", "Discount", null, 1, salesHeader.Discount, 0, LiveLinkConfiguration.GaapDiscountName));
            }

            if (!string.IsNullOrEmpty(salesHeader.DocketNumber))
            {
                // The docket number travels as the PLU text of a Cashier record with no count or
                // amount.
                records.Add(salesHeader.CreateSalesRecord(SalesRecordType.Cashier, "DocketNum", "DocketNum",
                                                        null, null, null, 0, salesHeader.DocketNumber));
            }

            return records;
        }

        /// <summary>
        /// Loads a header's lines and numbers them 1, 2, 3 and so on in query order as SequenceNo.
        /// A top-level line records its LINENUM against its sequence number; a linked line takes
        /// that number as ParentSequenceNo. Example: LINENUM 1 top-level, 2 linked to 1, 3
        /// top-level give SequenceNo 1, 2, 3 and parents 0, 1, 0.
        /// </summary>
        private List<GaapSalesLine> GetSalesLinesForSalesHeader(GaapSalesHeader salesHeader)
        {
            var salesLines = new List<GaapSalesLine>();
            
            // Lines are selected by the shift's node, the header index and the header's location.
            var getSalesLines = string.Format(Queries.GetSalesLines, salesHeader.Shift.Node, salesHeader.HeaderIndex, salesHeader.Location);
            var dataRows = GetDataRows(getSalesLines, "SalesLines");

            long index = 1;
            var incrementalSequenceIds = new Dictionary<long, long>();

            foreach (var row in dataRows)
            {
                // Stays 0 for top-level lines and for lines linked to a LINENUM not seen earlier
                // in the result.
                long parentSequenceNo = 0;

                //get the line numbers
                var lineNum = row.TryGetValueFromRow("LINENUM", (short)0);
                // A missing LINKEDTOLINE reads as -1 and makes the line top-level. Dictionary.Add
                // below throws if two top-level lines share a LINENUM, which ends the run in
                // Process's catch.
                var linkedToLine = row.TryGetValueFromRow("LINKEDTOLINE", (short)-1);

                //-1 == no parent, add to incrementalSequence
                if (linkedToLine == -1)
                {
                    //current index is the parent sequence no
                    incrementalSequenceIds.Add(lineNum, index);
                }
                else //there is a parent line
                {
                    //get parent line sequence no
                    incrementalSequenceIds.TryGetValue(linkedToLine, out parentSequenceNo);
                }

                // Leading zeros are stripped from ITEMCODE and an all-zero or empty code becomes
                // "0". Example: "000123" gives "123" and "000000" gives "0".
                var salesLine = new GaapSalesLine()
                {
                    Header = salesHeader,
                    LineNum = lineNum,
                    LinkedToLine = linkedToLine,
                    LineType = (SalesLineType)row.TryGetValueFromRow("LINETYPE", (short)0),
                    LineIsCooking = string.Equals(row.TryGetValueFromRow("LINEISCOOKING", ""), "T", StringComparison.OrdinalIgnoreCase),
                    ItemCode = (row.TryGetValueFromRow("ITEMCODE", "").TrimStart('0') == "") ? "0" : row.TryGetValueFromRow("ITEMCODE", "").TrimStart('0'), //this deals with the 000000  receipt/ticket gift card starter code
                    ItemDescription = row.TryGetValueFromRow("ITEMDESCRIPTION", ""),
                    ItemStatus = (ItemStatus)row.TryGetValueFromRow("ITEMSTATUS", (short)0),
                    QuantitySold = row.TryGetValueFromRow("QTYSOLD", .0d),
                    LineCost = row.TryGetValueFromRow("LINECOST", decimal.Zero),
                    LineTotal = row.TryGetValueFromRow("LINETOTAL", decimal.Zero),
                    LineTax = row.TryGetValueFromRow("LINETAX", decimal.Zero),
                    LineExcl = row.TryGetValueFromRow("LINEEXCL", decimal.Zero),
                    TaxDescription = row.TryGetValueFromRow("TAXDESCRIPTION", ""),
                    TaxRate = row.TryGetValueFromRow("TAXRATE", decimal.Zero),
                    AuthType1 = row.TryGetValueFromRow("AUTHTYPE1", (short)20),
                    AuthType2 = row.TryGetValueFromRow("AUTHTYPE2", (short)20),
                    AuthType3 = row.TryGetValueFromRow("AUTHTYPE3", (short)20),
                    AuthType4 = row.TryGetValueFromRow("AUTHTYPE4", (short)20),
                    GPItem = row.TryGetValueFromRow("GPITEM", "T"),
                    Discount = row.TryGetValueFromRow("DISCOUNTS",decimal.Zero),
                    SequenceNo = index,
                    ParentSequenceNo = parentSequenceNo
                };

                // Money fields are zeroed for non-turnover sales, while quantity, tax rate and the
                // line Discount are kept.
                if (salesHeader.IsNonTurnoverSale)
                {
                    salesLine.LineCost = decimal.Zero;
                    salesLine.LineTotal = decimal.Zero;
                    salesLine.LineTax = decimal.Zero;
                    salesLine.LineExcl = decimal.Zero;
                }
                
                salesLines.Add(salesLine);

                // index advances for every line, parent or child, so sequence numbers are unique
                // within the transaction.
                index++;
            }

            return salesLines;
        }

        /// <summary>
        /// Turns each line into records. Lines of a void transaction become RefundCR tender records
        /// carrying the line total, plus a zero-amount Void record when that total is nonzero.
        /// Other lines become Item or Modifier records priced at LineExcl with LineTax, and deleted
        /// or refunded lines with a nonzero total add a negated Void record and a Cashier removal
        /// record.
        /// </summary>
        private List<Sales> CreateLineItemsForTransaction(List<GaapSalesLine> salesLines)
        {
            var records = new List<Sales>();
            
            foreach (var transactionLine in salesLines)
            {
                // Voidness is read from the header, so every line of a void transaction takes this
                // path.
                if (transactionLine.Header.IsVoid)
                {
                    records.Add(transactionLine.Header.CreateSalesRecord(SalesRecordType.Tender,
                        GetRecordType(FinancialRecordSubType.RefundCR), GetRecordType(FinancialRecordSubType.RefundCR),
                        transactionLine.SequenceNo, transactionLine.QuantitySold, transactionLine.LineTotal, 0,
                        transactionLine.ItemCode, null, null, null, null, null, transactionLine.ParentSequenceNo));

                    if (transactionLine.LineTotal != decimal.Zero)
                    {
                        records.Add(transactionLine.Header.CreateSalesRecord(SalesRecordType.Void,
                        VoidReason, VoidReason, transactionLine.SequenceNo, transactionLine.QuantitySold, decimal.Zero, 0,
                        transactionLine.ItemCode, null, null, null, null, null, 0));
                    }
                }
                else
                {
                    var recordType = transactionLine.IsModifier
                                        ? SalesRecordType.Modifier
                                        : SalesRecordType.Item;

                    // Non-sale lines carry NonSalesItem as both sub-types; other lines leave both
                    // empty.
                    string recordSubType = transactionLine.IsNonSale
                                            ? "NonSalesItem"
                                            : string.Empty;

                    string financialRecordSubType = transactionLine.IsNonSale
                                                     ? "NonSalesItem"
                                                     : string.Empty;

                    // The apply-tax flag is 1 whenever the line has a nonzero tax rate. The line
                    // Discount is passed on every item record, whatever GaapItemLevelDiscounts is
                    // set to.
                    records.Add(transactionLine.Header.CreateSalesRecord(recordType, recordSubType, financialRecordSubType,
                        transactionLine.SequenceNo, transactionLine.QuantitySold, transactionLine.LineExcl, 0,
                        transactionLine.ItemCode, null, null, transactionLine.TaxRate != decimal.Zero ? 1 : 0, transactionLine.LineTax, null, transactionLine.ParentSequenceNo, transactionLine.Discount));

                    //in case of a void or return record a void / return for the item
                    if (transactionLine.IsDeletionBefore || transactionLine.IsDeletionAfter || transactionLine.IsRefund)
                    {
                        // ADD Removal  (Void)
                        if (transactionLine.LineTotal != decimal.Zero)//Bug: 31282
                        {
                            // The Void record negates quantity and total, e.g. quantity 2 and
                            // total 9.00 become -2 and -9.00; its financial sub-type stays the
                            // NonSalesItem-or-empty value set above, and its parent sequence is 0.
                            recordType = SalesRecordType.Void;
                            recordSubType = GetRecordType(SalesRecordType.Void);
                            records.Add(transactionLine.Header.CreateSalesRecord(recordType, recordSubType, financialRecordSubType,
                                transactionLine.SequenceNo, transactionLine.QuantitySold*-1, transactionLine.LineTotal*-1, 0,
                                transactionLine.ItemCode, null, null, null, null, null, 0));
                            
                            // Deletion before picks ItemVoidRemoveBF; deletion after and refund
                            // both pick ItemVoidRemoveAF. The removal record repeats the negated
                            // values and keeps the line's parent sequence.
                            recordSubType = transactionLine.IsDeletionBefore ? GetRecordType(FinancialRecordSubType.ItemVoidRemoveBF) :
                                                                    GetRecordType(FinancialRecordSubType.ItemVoidRemoveAF);
                            financialRecordSubType = recordSubType;
                            records.Add(transactionLine.Header.CreateSalesRecord(
                                SalesRecordType.Cashier, recordSubType, financialRecordSubType,
                                transactionLine.SequenceNo, transactionLine.QuantitySold * -1, transactionLine.LineTotal * -1, 0,
                                transactionLine.ItemCode, null, null, null, null, null, transactionLine.ParentSequenceNo));
                        }
                    }
                }
            }

            return records;
        }
        
        /// <summary>
        /// Returns one SpeedOfService record per timestamp that is not DATETIME_NULL, in a fixed
        /// order, each carrying its time as yyyy-MM-dd HH:mm:ss in the PLU text. With no
        /// speed-of-service row the list is empty.
        /// </summary>
        private List<Sales> CreateSpeedOfServiceRecords(GaapSalesHeader salesHeader, DateTime businessDay)
        {
            var records = new List<Sales>();

            //get speed of service
            var speedOfService = GetSpeedOfServiceForSalesHeader(salesHeader, businessDay);

            if (speedOfService != null)
            {
                //add in the start/end records
                if (speedOfService.FirstOrderedTime != MxConstants.DATETIME_NULL)
                {
                    records.Add(salesHeader.CreateSalesRecord(SalesRecordType.SpeedOfService, "OrderStart",
                        "OrderStart", null, null, null, 0, speedOfService.FirstOrderedTime.ToString("yyyy-MM-dd HH:mm:ss")));
                }

                if (speedOfService.FirstLineTime != MxConstants.DATETIME_NULL)
                {
                    records.Add(salesHeader.CreateSalesRecord(SalesRecordType.SpeedOfService, "FirstLineItem",
                        "FirstLineItem", null, null, null, 0, speedOfService.FirstLineTime.ToString("yyyy-MM-dd HH:mm:ss")));
                }

                if (speedOfService.LastOrderedTime != MxConstants.DATETIME_NULL)
                {
                    records.Add(salesHeader.CreateSalesRecord(SalesRecordType.SpeedOfService, "LastOrderedTime",
                        "LastOrderedTime", null, null, null, 0, speedOfService.LastOrderedTime.ToString("yyyy-MM-dd HH:mm:ss")));
                }

                if (speedOfService.PaymentStartTime != MxConstants.DATETIME_NULL)
                {
                    records.Add(salesHeader.CreateSalesRecord(SalesRecordType.SpeedOfService, "OrderTender",
                        "OrderTender", null, null, null, 0, speedOfService.PaymentStartTime.ToString("yyyy-MM-dd HH:mm:ss")));
                }

                if (speedOfService.OrderDoneTime != MxConstants.DATETIME_NULL)
                {
                    records.Add(salesHeader.CreateSalesRecord(SalesRecordType.SpeedOfService, "OrderDoneTime",
                        "OrderDoneTime", null, null, null, 0, speedOfService.OrderDoneTime.ToString("yyyy-MM-dd HH:mm:ss")));
                }

                if (speedOfService.ReceivedTime != MxConstants.DATETIME_NULL)
                {
                    records.Add(salesHeader.CreateSalesRecord(SalesRecordType.SpeedOfService, "ReceivedTime",
                        "ReceivedTime", null, null, null, 0, speedOfService.ReceivedTime.ToString("yyyy-MM-dd HH:mm:ss")));
                }

                // PackedTime and PickupTime are derived in GetSpeedOfServiceForSalesHeader rather
                // than read from a column.
                if (speedOfService.PackedTime != MxConstants.DATETIME_NULL)
                {
                    records.Add(salesHeader.CreateSalesRecord(SalesRecordType.SpeedOfService, "PackedTime",
                        "PackedTime", null, null, null, 0, speedOfService.PackedTime.ToString("yyyy-MM-dd HH:mm:ss")));
                }

                if (speedOfService.PickupTime != MxConstants.DATETIME_NULL)
                {
                    records.Add(salesHeader.CreateSalesRecord(SalesRecordType.SpeedOfService, "PickupTime",
                        "PickupTime", null, null, null, 0, speedOfService.PickupTime.ToString("yyyy-MM-dd HH:mm:ss")));
                }

                if (speedOfService.BumpFromControllerTime != MxConstants.DATETIME_NULL)
                {
                    // BumpTime comes from the controller bump; the packer bump only feeds
                    // PackedTime.
                    records.Add(salesHeader.CreateSalesRecord(SalesRecordType.SpeedOfService, "BumpTime",
                        "BumpTime", null, null, null, 0, speedOfService.BumpFromControllerTime.ToString("yyyy-MM-dd HH:mm:ss")));
                }

                if (speedOfService.LastRecalledTime != MxConstants.DATETIME_NULL)
                {
                    records.Add(salesHeader.CreateSalesRecord(SalesRecordType.SpeedOfService, "OrderRecall",
                        "OrderRecall", null, null, null, 0, speedOfService.LastRecalledTime.ToString("yyyy-MM-dd HH:mm:ss")));
                }
            }

            return records;
        }
        
        /// <summary>
        /// Reads the first speed-of-service row for the header's original transaction number and
        /// the business day, with DATETIME_NULL for missing columns. Returns null when there is no
        /// row or the query fails.
        /// </summary>
        private GaapSpeedOfService GetSpeedOfServiceForSalesHeader(GaapSalesHeader salesHeader, DateTime businessDay)
        {
            GaapSpeedOfService speedOfService = null;

            // The invariant culture keeps the month abbreviation in the query independent of the
            // machine's culture settings.
            var getSpeedOfServiceForSalesHeader = string.Format(Queries.GetSpeedOfService, salesHeader.OriginalTransactionNumber, businessDay.ToString("dd-MMM-yyyy", System.Globalization.CultureInfo.InvariantCulture));
            // When the GetSpeedRecords was queried from the FireBird database, the DATE field from SPEEDOFSERVICE table was picking up the date before + 1. So from the stored procedure, the date value is sent as dd-MMM-yyyy format which was formatted to DateTime. TimeOfDay was formatted and added to achieve the original date and time value that was stored in Firebird db.
            var dataRows =  GetDataRows(getSpeedOfServiceForSalesHeader, "SpeedRecords");

            if (dataRows != null && dataRows.Length > 0)
            {
                var row = dataRows[0];
                speedOfService = new GaapSpeedOfService
                {
                    FirstOrderedTime = row.TryGetValueFromRow("FIRSTORDEREDTIME", MxConstants.DATETIME_NULL),
                    FirstLineTime = row.TryGetValueFromRow("FIRSTLINETIME", MxConstants.DATETIME_NULL),
                    LastOrderedTime = row.TryGetValueFromRow("LASTORDEREDTIME", MxConstants.DATETIME_NULL),
                    PaymentStartTime = row.TryGetValueFromRow("PAYMENTSTARTTIME", MxConstants.DATETIME_NULL),
                    OrderDoneTime = row.TryGetValueFromRow("TRANDONETIME", MxConstants.DATETIME_NULL),
                    ReceivedTime = row.TryGetValueFromRow("LASTBUMPFROMKDS", MxConstants.DATETIME_NULL),
                    TransactionDoneTime = row.TryGetValueFromRow("TRANDONETIME", MxConstants.DATETIME_NULL),
                    BumpFromPackerTime = row.TryGetValueFromRow("BUMPFROMPACKER", MxConstants.DATETIME_NULL),
                    BumpFromControllerTime = row.TryGetValueFromRow("BUMPFROMCONTROLLER", MxConstants.DATETIME_NULL),
                    LastRecalledBumpTime = row.TryGetValueFromRow("LASTRECALLEDBUMPTIME", MxConstants.DATETIME_NULL),
                    LastRecalledTime = row.TryGetValueFromRow("LASTRECALLEDTIME", MxConstants.DATETIME_NULL),
                    LastPosPickupTime = row.TryGetValueFromRow("LASTPOSPICKUPTIME", MxConstants.DATETIME_NULL)
                };

                // PickupTime takes the later of LASTPOSPICKUPTIME and LASTORDEREDTIME, and
                // PackedTime the later of BUMPFROMPACKER and LASTBUMPFROMKDS; both comparisons
                // treat DATETIME_NULL as an ordinary date.
                speedOfService.PickupTime = speedOfService.LastPosPickupTime > speedOfService.LastOrderedTime ? speedOfService.LastPosPickupTime : speedOfService.LastOrderedTime;
                speedOfService.PackedTime = speedOfService.BumpFromPackerTime > speedOfService.ReceivedTime ? speedOfService.BumpFromPackerTime : speedOfService.ReceivedTime;
            }

            return speedOfService;
        }

        /// <summary>
        /// Has no existence check of its own; Process performs that check before any shift work
        /// starts.
        /// </summary>
        public void InsertEndOfDay(GaapDayInformation dayInformation)
        {
            SalesMainService.Insert(CreateEndOfDayRecords(dayInformation));
        }

        long GetEndOfDayTransactionID(GaapDayInformation dayInformation)
        {
            // Builds the day-end id from digits: the GAAP transaction version, the node padded to
            // 3 digits, then the completion time as year, month, day, hour, minute and second with
            // fixed widths. Example: node 7 gives "007" and a time of 09:05:03 gives "090503". The
            // same node and completion time always give the same id, which the rerun check in
            // Process relies on.
            return long.Parse(string.Join(string.Empty,
                                (int) MxTypes.TransactionVersion.GAAP,
                                dayInformation.Node.ToString().PadLeft(3,'0'),
                                dayInformation.CompletedOn.Year.ToString().PadLeft(4, '0'),
                                dayInformation.CompletedOn.Month.ToString().PadLeft(2,'0'),
                                dayInformation.CompletedOn.Day.ToString().PadLeft(2, '0'),
                                dayInformation.CompletedOn.Hour.ToString().PadLeft(2, '0'),
                                dayInformation.CompletedOn.Minute.ToString().PadLeft(2, '0'),
                                dayInformation.CompletedOn.Second.ToString().PadLeft(2, '0')));
        }

        /// <summary>
        /// Returns a DayEnd header and a DayClose cashier record sharing the day-end id as
        /// TransactionID and POSTransactionID and dated at CompletedOn; every other Sales field
        /// keeps its default.
        /// </summary>
        List<Sales> CreateEndOfDayRecords(GaapDayInformation dayInformation)
		{
		    // Recomputed from the same day information, so it equals the id Process looked up.
		    var eodTransactionId = GetEndOfDayTransactionID(dayInformation);
            var sales = new List<Sales>()
            {
                new Sales
                {
                    // "H" and "C" are written as literal record-type codes here rather than
                    // through Sales.GetRecordType.
                    RecordType = "H",
                    RecordSubType = GetRecordType(HeaderRecordSubType.DayEnd),
                    SubTypeDescription = GetRecordType(HeaderRecordSubType.DayEnd),
                    TransactionID = eodTransactionId,
                    PollDate =  dayInformation.CompletedOn.ToString("yyyy-MM-dd HH:mm:ss"),
                    BusinessDay = dayInformation.BusinessDay,
                    EntityID = entityId,
                    POSTransactionID = eodTransactionId
                },
                new Sales
                {
                    RecordType = "C",
                    RecordSubType = "DayClose",
                    SubTypeDescription = "DayClose",
                    TransactionID = eodTransactionId,
                    PollDate = dayInformation.CompletedOn.ToString("yyyy-MM-dd HH:mm:ss"),
                    BusinessDay = dayInformation.BusinessDay,
                    EntityID = entityId,
                    POSTransactionID = eodTransactionId
                }
            };

            return sales;
        }

        private void InsertDayValidation(GaapDayInformation dayInformation)
        {
            // No existence check: the rows share the day-end transaction id written just before.
            SalesMainService.Insert(CreateDayValidationRecords(dayInformation), false);
        }

        /// <summary>
        /// Builds three VALIDATION records, for gross sales, net sales and tax, from the totals
        /// over FirstShift..LastShift. All three carry the day-end id and share one transaction
        /// count. No totals row, including a failed query, means no records.
        /// </summary>
        private List<Sales> CreateDayValidationRecords(GaapDayInformation dayInformation)
        {
            var eodTransactionId = GetEndOfDayTransactionID(dayInformation);
            var records = new List<Sales>();

            var getDayValidations = string.Format(Queries.GetDayValidationTotals, dayInformation.FirstShift,
                                                        dayInformation.LastShift);

            var dataRows = GetDataRows(getDayValidations, "DayValidationTotals");

            if (dataRows == null || dataRows.Length == 0)
            {
                return records;
            }

            // Only the first totals row is used.
            var row = dataRows[0];

            // The count query is narrowed by node and location as well as by the shift range,
            // unlike the totals query.
            getDayValidations = string.Format(Queries.GetDailyTransactionCount, dayInformation.FirstShift, 
                dayInformation.LastShift,
                dayInformation.Node,
                dayInformation.Location);

            var trnCountRow = GetDataRows(getDayValidations, "TransactionCountRows");

            // Reads the first row when there is one. An empty result, including the empty array
            // returned on a query error, leaves the count at 0 so the records are still written.
            var totalTrnCount = trnCountRow.Length > 0 ? trnCountRow[0] : null;
            
            var transactionCount = 0;
            if (totalTrnCount != null)
                int.TryParse(totalTrnCount["TransactionCount"].ToString(), out transactionCount);

            // gross sales
            var amount = decimal.Zero;

            // TryParse leaves 0 when the cell is DBNull, empty or not a number, so a bad value
            // writes a zero total instead of failing; parsing follows the current culture.
            decimal.TryParse(row["GROSSSALES"].ToString(), out amount);

            //grossSales Validation Report
            records.Add(new Sales()
            {
                TransactionID = eodTransactionId,
                EntityID = entityId,
                RecordType = "VALIDATION",
                RecordSubType = "DayValidate",
                SubTypeDescription =  "DayValidate",
                POSTransactionID = eodTransactionId,
                RegisterID = 0,
                CustomerID = "",
                PollDate = dayInformation.CompletedOn.ToString("yyyy-MM-dd HH:mm:ss"),
                PollAmount = amount,
                PollCount = transactionCount,
                PLUCode = "GrossSalesTotal",
                PLUCodeID = 0,
                ClerkID = 0,
                ClerkName = "",
                ApplyTax = 0,
                ItemTax = decimal.Zero,
                Flag = 0,
                BusinessDay = dayInformation.BusinessDay
            });
            
            // net sales
            amount = decimal.Zero;

            // Net sales follow the same TryParse rule as gross sales.
            decimal.TryParse(row["NETSALES"].ToString(), out amount);

            //netSales Validation Report
            records.Add(new Sales()
            {
                TransactionID = eodTransactionId,
                EntityID = entityId,
                RecordType = "VALIDATION",
                RecordSubType = "DayValidate",
                SubTypeDescription = "DayValidate",
                POSTransactionID = eodTransactionId,
                RegisterID = 0,
                CustomerID = "",
                PollDate = dayInformation.CompletedOn.ToString("yyyy-MM-dd HH:mm:ss"),
                PollAmount = amount,
                PollCount = transactionCount,
                PLUCode = "NetSalesTotal",
                PLUCodeID = 0,
                ClerkID = 0,
                ClerkName = "",
                ApplyTax = 0,
                ItemTax = decimal.Zero,
                Flag = 0,
                BusinessDay = dayInformation.BusinessDay
            });

            // tax
            amount = decimal.Zero;

            // DataRow lookup by name falls back to case-insensitive matching, so an upper-case TAX
            // column is also found.
            decimal.TryParse(row["Tax"].ToString(), out amount);

            //tax Validation Report
            records.Add(new Sales()
            {
                TransactionID = eodTransactionId,
                EntityID = entityId,
                RecordType = "VALIDATION",
                RecordSubType = "DayValidate",
                SubTypeDescription = "DayValidate",
                POSTransactionID = eodTransactionId,
                RegisterID = 0,
                CustomerID = "",
                PollDate = dayInformation.CompletedOn.ToString("yyyy-MM-dd HH:mm:ss"),
                PollAmount = amount,
                PollCount = transactionCount,
                PLUCode = "TaxTotal",
                PLUCodeID = 0,
                ClerkID = 0,
                ClerkName = "",
                ApplyTax = 0,
                ItemTax = decimal.Zero,
                Flag = 0,
                BusinessDay = dayInformation.BusinessDay
            });

            return records;
        }

        /// <summary>
        /// Runs qry on this instance's connection string and returns the first table's rows,
        /// filtered through DataTable.Select when a filter is given. A failed query is logged,
        /// reported through POSHelper.OnError and returns an empty array, never null, so callers
        /// see a failure as no data.
        /// </summary>
        private DataRow[] GetDataRows(string qry, string datasetName, string filter = null)
        {
            var ds = new DataSet();
            var error = string.Empty;

            if (!modLiveLink.RENVATECLocalGeneric_ListAll(connectionString, qry, datasetName, ref ds, ref error))
            {
                modLiveLink.LogEvent(EventLogEntryType.Error, "GAAP processing failed: {0}", error);
                POSHelper.OnError(entityId, "GAAP Database Error", error, String.Empty);
                return new DataRow[0];
            }

            // Select without a filter returns every row of the table.
            return filter == null ? ds.Tables[0].Select() : ds.Tables[0].Select(filter);
        }

        /// <summary>
        /// Turns an enum value into text through EnumUtils&lt;T&gt;.GetClassName; these strings
        /// serve as record sub-types, descriptions and tender labels throughout the class.
        /// </summary>
        internal static string GetRecordType<T>(T recordType)
        {
            return EnumUtils<T>.GetClassName(recordType);
        }

        internal static string Right( string value, int length)
        {
            // Returns the last length characters, or the whole value when it is shorter. Example:
            // Right("12345", 3) gives "345" and Right("12", 3) gives "12"; a null value throws.
            return (value.Length >= length) ? value.Substring(value.Length - length) : value;
        }
    }
}
