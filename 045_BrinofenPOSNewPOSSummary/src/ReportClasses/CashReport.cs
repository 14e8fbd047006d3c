/*
 * Turns one cash summary XML file into sales records. ParseReport deserializes the file's Response
 * element, and AddSummaryReport rejects business days before the configured cutoff and builds a
 * tender id-to-name map. It then takes a register id from the digits of each POS record's id. For
 * each operator session, ProcessCashSummary builds and inserts cash statistics transactions, then
 * a cash details transaction, then a cashier-close transaction. The fields _registerId, _flag and
 * _transactionVersion carry state between these methods, and every Sales builder reads them when
 * it is called, so they must be set before any record is created. When a transaction id already
 * exists, an unchanged amount is skipped and a changed one is inserted as a new version together
 * with reversal records.
 */
using RENVATEC.Utilities;
using Brinofen.BusinessObjects.LiveLink;
using Brinofen.POS.Common.Exceptions;
using Brinofen.POS.NewPOSSummary.BusinessObjects;
using Brinofen.POS.NewPOSSummary.BusinessObjects.Cash;
using Brinofen.POS.NewPOSSummary.Services.Interface;
using Brinofen.Services.LiveLink;
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Text.RegularExpressions;
using System.Threading;
using System.Xml;
using System.Xml.Serialization;

namespace Brinofen.POS.NewPOSSummary.ReportClasses
{
    /// <summary>
    /// Keeps its state in instance fields that are reused across POS records and sessions, so one
    /// instance should run one AddSummaryReport at a time.
    /// </summary>
    public class CashReport : INewReport
    {
        #region Variables
        /// <summary>
        /// Used for every insert. Existing records are looked up through the static
        /// SalesMainService.GetRecordByTransaction instead.
        /// </summary>
        private readonly ISalesMainService _salesMainService = new Services.SalesMainService();
        /// <summary>
        /// Maps a trimmed tender id to its name. GetAllTenders fills it and AddTenders reads it. It
        /// is never cleared, so a second run on the same instance keeps the earlier entries.
        /// </summary>
        private readonly Dictionary<string, string> tenderTypes = new Dictionary<string, string>();
        private readonly string _xmlFileName;
        /// <summary>
        /// Is 0 for a transaction not yet stored, or one above the stored version when a changed
        /// transaction is re-sent. Every Sales record built copies it.
        /// </summary>
        private int _transactionVersion;
        /// <summary>
        /// Holds the service type from getServiceType while cash statistics are built, and 0 for
        /// cash details and cashier close. It goes into both the statistics transaction id and
        /// every record.
        /// </summary>
        private int _flag;
        /// <summary>
        /// Holds the number parsed from the current POS record's id. Every transaction id and
        /// record built for that POS uses it.
        /// </summary>
        private int _registerId;
        /// <summary>
        /// Must be set by the caller before AddSummaryReport, because lookups, records and log
        /// messages all read it.
        /// </summary>
        private int _entityId;
        #endregion

        #region Ctor
        /// <summary>Initializes a new instance of the <see cref="CashReport" /> class.</summary>
        /// <param name="xmlFileName">Name of the XML file.</param>
        public CashReport(string xmlFileName)
        {
            _xmlFileName = xmlFileName;
        }
        #endregion

        #region Properties
        public int EntityId
        {
            get { return _entityId; }
            set { _entityId = value; }
        }
        /// <summary>
        /// Reports the register id of the last POS record whose id held digits.
        /// </summary>
        public int RegisterId => _registerId;
        #endregion

        #region Methods
        /// <summary>Adds the summary report.</summary>
        /// <returns>
        ///   <c>0</c>.
        /// </returns>
        public int AddSummaryReport(Func<string, SalesServiceType> getServiceType)
        {
            // ParseReport either returns a Response, which may be empty, or throws
            // XmlFileProcessException. The null check does not catch the empty case.
            var cashResponse = ParseReport();

            if (cashResponse != null)
            {
                // requestDate must be exactly eight digits in year, month, day order. Any other
                // form throws FormatException, which this method does not catch.
                var businessday = DateTime.ParseExact(cashResponse.requestDate, "yyyyMMdd", CultureInfo.InvariantCulture);
                // The cutoff setting is parsed with Convert.ToDateTime in the current culture. An
                // earlier business day rejects the whole file before any POS is processed.
                if (businessday < Convert.ToDateTime(NewPOSSummaryConfiguration.NewPOSSummaryDoNotProcessBefore))
                {
                    throw new Exception(string.Format("NewPOSSummary Businessday is earlier than {0}", NewPOSSummaryConfiguration.NewPOSSummaryDoNotProcessBefore));
                }

                // Must run before the POS loop, because AddTenders skips any tender whose id is
                // not in the map.
                GetAllTenders(cashResponse);

                // A file with no TenderTable entries, including an empty Response, stops here with
                // an exception.
                if (tenderTypes.Count < 1)
                {
                    throw new Exception(string.Format("NewPOSSummary doesn't have valid TenderTypes"));
                }

                foreach (var posRecord in cashResponse.POS)
                {
                    try
                    {
                        // Takes the first run of digits in the POS id, so "POS12" gives 12 and
                        // "7A3" gives 7. An id with no digits, or digits too large for int, fails
                        // TryParse, and that POS is skipped without a log entry.
                        if (int.TryParse(Regex.Match(posRecord.id, @"\d+").Value, out _registerId))
                        {
                            ProcessCashSummary(posRecord, businessday, getServiceType);
                        }
                    }
                    catch (Exception ex)
                    {
                        // A failure on one POS is logged and the loop moves on. Records already
                        // inserted for that POS are not undone.
                        MxLogger.LogError(MxLogger.LogCategory.POSSummary, "Exception occurred transferring cash summary records for EntityID:[{0}]. POS: {1} Exception: {2}", _entityId, posRecord.id, ex.ToString());
                    }

                    // The delay applies after every POS record, including skipped and failed ones.
                    Thread.Sleep(NewPOSSummaryConfiguration.NewPOSSummaryTransactionProcessDelay);
                }
            }

            // The result is 0 on every path that does not throw.
            return 0;
        }

        /// <summary>Parses the report.</summary>
        /// <returns>
        ///   <c>Response</c>.
        /// </returns>
        private Response ParseReport()
        {
            // This empty Response is returned when the root is not named Response or no Response
            // node is found.
            var cashResponse = new Response();

            try
            {
                var xmlDocument = new XmlDocument();
                // With no resolver, external resources referenced by the document are not fetched
                // while it loads.
                xmlDocument.XmlResolver = null;
                xmlDocument.Load(_xmlFileName);

                // Binds the prefix "d" to the root's namespace so the XPath below can match
                // Response elements in a default namespace. With no namespace the URI is empty and
                // "d:" matches unqualified names.
                var nsmgr = new XmlNamespaceManager(xmlDocument.NameTable);
                if (xmlDocument.DocumentElement == null)
                {
                    throw new XmlFileProcessException("Invalid XML document - missing cash root element", _xmlFileName);
                }
                nsmgr.AddNamespace("d", xmlDocument.DocumentElement.NamespaceURI);

                // Name is the qualified name, so a root written with a prefix, such as
                // "x:Response", does not match and the empty Response is returned.
                if (xmlDocument.DocumentElement.Name == "Response")
                {
                    // The query also matches the root itself. Only the first match in document
                    // order is deserialized.
                    var responseNodes = xmlDocument.SelectNodes("//d:Response", nsmgr);

                    if (responseNodes == null)
                    {
                        throw new XmlFileProcessException("Invalid XML document - No Response Nodes", _xmlFileName);
                    }
                    // XmlSerializer maps the Response element onto the generated Response type.
                    // Its requestDate, TenderTable and POS members drive the rest of the
                    // processing.
                    var serializer = new XmlSerializer(typeof(Response));
                    if (responseNodes.Count > 0)
                    {
                        using (var reader = new XmlNodeReader(responseNodes.Item(0)))
                        {
                            cashResponse = (Response)serializer.Deserialize(reader);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Every failure in the try block is rewrapped here with the original as the inner
                // exception. This includes the XmlFileProcessException thrown above, load errors
                // and serializer errors.
                throw new XmlFileProcessException(string.Format("Failed to open cash xml file [{0}].", _xmlFileName), _xmlFileName, ex);
            }

            return cashResponse;
        }

        /// <summary>
        /// Adds each tender under its trimmed id. For duplicate ids the first name wins, and a null
        /// TenderTable leaves the map unchanged.
        /// </summary>
        private void GetAllTenders(Response cashResponse)
        {
            if (cashResponse.TenderTable != null)
            {
                foreach (var tender in cashResponse.TenderTable)
                {
                    if (!tenderTypes.ContainsKey(tender.id.Trim()))
                    {
                        tenderTypes.Add(tender.id.Trim(), tender.name);
                    }
                }
            }
        }
        /// <summary>
        /// Handles each operator session in a fixed order: statistics, then details, then cashier
        /// close. AddCashDetails and AddCashierClose rely on that order when they reset _flag.
        /// </summary>
        private void ProcessCashSummary(ResponsePOS responsePOS, DateTime businessDay, Func<string, SalesServiceType> getServiceType)
        {
            if (responsePOS.OperatorSession != null)
            {
                foreach (var operatorSession in responsePOS.OperatorSession)
                {
                    try
                    {
                        // The logout time "yyyyMMdd HH:mm:ss" is cut to minute precision here.
                        // Statistics and details ids therefore drop the seconds, while
                        // AddCashierClose builds its own id with seconds.
                        var logoutDateTime = DateTime.ParseExact(operatorSession.logout, "yyyyMMdd HH:mm:ss", CultureInfo.InvariantCulture).ToString("yyyyMMddHHmm");

                        if (operatorSession.CashStatistics != null)
                        {
                            AddCashStatistics(operatorSession, businessDay, logoutDateTime, getServiceType);
                        }

                        if (operatorSession.CashDetails != null)
                        {
                            AddCashDetails(operatorSession, businessDay, logoutDateTime);
                        }

                        // Runs even when the session has neither statistics nor details, so every
                        // session that parses reaches a cashier-close attempt.
                        AddCashierClose(operatorSession, businessDay);
                    }
                    catch (Exception ex)
                    {
                        // A failure, such as a malformed logout or a non-numeric session id,
                        // abandons the rest of that session only. Transactions it already inserted
                        // stay.
                        MxLogger.LogError(MxLogger.LogCategory.POSSummary,"Exception occurred processing Hourly sales summary records for EntityID:[{0}]. POS: {1} , BusinessDay {2} , OperatorSessionId {3} Exception: {4}", _entityId, responsePOS.id, businessDay, operatorSession.id, ex.ToString());
                    }
                }
            }
        }
        /// <summary>
        /// Builds one control transaction per session from CashDetails. Its id has no service flag,
        /// so the same session always maps to the same id on every poll.
        /// </summary>
        private void AddCashDetails(ResponsePOSOperatorSession operatorSession, DateTime businessDay, string logoutDateTime)
        {
            var sales = new List<Sales>();
            var reverseSales = new List<Sales>();

            var transactionId = NewReports.CreateTransactionId(logoutDateTime, operatorSession.id, _registerId);
            var posTransactionId = transactionId;
            // Convert.ToInt16 throws if the session id is not a 16-bit integer. ProcessCashSummary
            // catches the exception and logs it.
            var checkInfo = new Check(_entityId, businessDay, _registerId, transactionId, posTransactionId, operatorSession.logout, Convert.ToInt16(operatorSession.id), operatorSession.name);

            // The reset is needed because AddCashStatistics runs first and leaves _flag at the
            // last statistic's service type. Without it, these records would carry that flag.
            _flag = 0;
            _transactionVersion = 0;

            //We do a check if the CashDetails record is the as the one in the DB.  The detail will be the same every poll cycle hence problems occur.
            var curRecord = SalesMainService.GetRecordByTransaction(_entityId, businessDay, _registerId, transactionId);
            //If the record is in the DB, we check the cash. If the GT are the same, we will ignore the record, else we will do a tran-version
            if (curRecord != null)
            {
                // The figure compared is the net movement of the session's grand total. For
                // example, initialGT 1000 and finalGT 1250 give 250, and a stored PollAmount of
                // 250 means nothing is inserted.
                var grandTotal = operatorSession.finalGT - operatorSession.initialGT;
                if (curRecord.PollAmount == grandTotal)
                {
                    //The amount / grand total is the same - no updates been done to the record.
                    return;
                }

                // Fetches reversal records for the stored version. The new records take the next
                // version, for example version 2 when the reversals carry version 1.
                reverseSales = NewReports.GetReverseTransaction(_entityId, businessDay, _registerId, transactionId, curRecord.TransactionVersion);
                _transactionVersion = reverseSales[0].TransactionVersion + 1;
            }

            // AddControlTransaction reads _transactionVersion, so it has to run after the version
            // above is settled.
            sales.AddRange(AddControlTransaction(operatorSession, checkInfo));

            // A changed transaction is inserted together with its reversals. A first sighting
            // inserts only the new records.
            if (reverseSales.Count > 0)
            {
                _salesMainService.Insert(reverseSales, sales);
            }
            else
            {
                _salesMainService.Insert(sales);
            }
        }
        /// <summary>
        /// Builds a separate transaction for each cash statistic. The flag from getServiceType is
        /// part of the transaction id, so statistics with different service types get distinct ids
        /// within one session.
        /// </summary>
        private void AddCashStatistics(ResponsePOSOperatorSession operatorSession, DateTime businessDay, string logoutDateTime, Func<string, SalesServiceType> getServiceType)
        {
            //Get cash totals
            foreach (var cashStatistic in operatorSession.CashStatistics)
            {
                var sales = new List<Sales>();
                var reverseSales = new List<Sales>();

                // Resets the version for each statistic so a version found for one statistic does
                // not leak into the next.
                _transactionVersion = 0;

                // A statistic without a Cash total produces no records and leaves _flag as the
                // previous statistic set it.
                if (cashStatistic.CashTotals.Cash != null)
                {
                    // Converts the statistic's name to a SalesServiceType and stores its numeric
                    // value as the flag for the transaction id and every record below.
                    _flag = (int)getServiceType(cashStatistic.name.ToString());
                    var transactionId = NewReports.CreateTransactionId(logoutDateTime, operatorSession.id, _registerId, _flag);
                    var posTransactionId = transactionId;
                    
                    //We do a check if the CashStatistic record is the as the one in the DB.  The totals will be the same every poll cycle hence problems occur.
                    var curRecord = SalesMainService.GetRecordByTransaction(_entityId, businessDay, _registerId, transactionId);
                    //If the record is in the DB, we check the cash. If the amounts are the same, we will ignore the record, else we will do a tran-version
                    if (curRecord != null)
                    {
                        // An unchanged net cash amount means the stored transaction is current, so
                        // the loop moves to the next statistic.
                        if (curRecord.PollAmount == cashStatistic.CashTotals.Cash.netAmount)
                        {
                            //The amount / grand total is the same - no updates been done to the record.
                            continue;
                        }

                        // As in AddCashDetails, the reversals come from the stored version, and
                        // the new records are stamped one version higher.
                        reverseSales = NewReports.GetReverseTransaction(_entityId, businessDay, _registerId, transactionId, curRecord.TransactionVersion);
                        _transactionVersion = reverseSales[0].TransactionVersion + 1;
                    }
                    // Built after the version is known. The Check does not carry the version,
                    // because the records read it from _transactionVersion.
                    var checkInfo = new Check(_entityId, businessDay, _registerId, transactionId, posTransactionId, operatorSession.logout, Convert.ToInt16(operatorSession.id), operatorSession.name);
                    sales.AddRange(AddCashTotals(checkInfo, cashStatistic.CashTotals));

                    if (reverseSales.Count > 0)
                    {
                        _salesMainService.Insert(reverseSales, sales);
                    }
                    else
                    {
                        _salesMainService.Insert(sales);
                    }
                }
            }
        }
        /// <summary>
        /// Inserts a single CashierClosed control transaction per session, at most once. An
        /// existing id means return with no versioning or amount check.
        /// </summary>
        private void AddCashierClose(ResponsePOSOperatorSession operatorSession, DateTime businessDay)
        {
            var sales = new List<Sales>();

            // Uses seconds precision, unlike the minute-precision id in AddCashDetails. This keeps
            // the cashier-close id apart from the details id when both are built without a flag.
            var logoutDateTime = DateTime.ParseExact(operatorSession.logout, "yyyyMMdd HH:mm:ss", CultureInfo.InvariantCulture).ToString("yyyyMMddHHmmss");
            var transactionId = NewReports.CreateTransactionId(logoutDateTime, operatorSession.id, _registerId);
            var posTransactionId = transactionId;
            var checkInfo = new Check(_entityId, businessDay, _registerId, transactionId, posTransactionId, operatorSession.logout, Convert.ToInt16(operatorSession.id), operatorSession.name);

            var existingRecord = SalesMainService.GetRecordByTransaction(_entityId, businessDay, _registerId, transactionId);
            if (existingRecord != null)
            {
                return;
            }


            // Both fields may still hold values left by the statistics or details steps, and the
            // header and control record below read them.
            _flag = 0;
            _transactionVersion = 0;

            // The cashier-close header carries a poll amount of 0.
            sales.Add(AddHeader(checkInfo, 0));

            // A single control record with quantity 1 and sequence number 1. It follows the
            // header, which has sequence 0.
            sales.Add(new Sales(
                long.MinValue,
                NewReports.GetRecordType(SalesRecordType.Control),
                checkInfo.TransactionId,
                ControlRecordSubType.CashierClosed.ToString(),
                checkInfo.EntityId,
                checkInfo.RegisterId,
                checkInfo.PollDate,
                1d,
                0,
                checkInfo.ClerkId,
                checkInfo.ClerkName,
                string.Empty,
                0,
                0L,
                string.Empty,
                1,
                _flag,
                0,
                0,
                string.Empty,
                DateTime.Now,
                ControlRecordSubType.CashierClosed.ToString(),
                checkInfo.POSTransactionId,
                _transactionVersion,
                string.Empty,
                long.MinValue,
                checkInfo.BusinessDay,
                null));

            _salesMainService.Insert(sales);
        }
        /// <summary>
        /// Assumes CashDetails is not null, which AddCashDetails checks. The header carries finalGT
        /// minus initialGT. Tenders, void, cash out and reductions follow in that order, sharing
        /// one counter through ref, so their sequence numbers run 1, 2, 3 and so on with no gaps.
        /// </summary>
        private List<Sales> AddControlTransaction(ResponsePOSOperatorSession operatorSession, Check checkInfo)
        {
            var sales = new List<Sales>();
            var sequenceNo = 0;
            var grandTotal = operatorSession.finalGT - operatorSession.initialGT;

            sales.Add(AddHeader(checkInfo, grandTotal));

            if (operatorSession.CashDetails.Tenders != null)
            {
                sales.AddRange(AddTenders(operatorSession.CashDetails.Tenders, checkInfo, ref sequenceNo));
            }

            if (operatorSession.CashDetails.Void != null)
            {
                sales.Add(AddRefunds(operatorSession.CashDetails.Void, checkInfo, ref sequenceNo));
            }

            // A cash out is recorded only when its amount converts to a decimal greater than 0. An
            // amount that cannot be converted throws.
            if (operatorSession.CashDetails.CashOut != null && Convert.ToDecimal(operatorSession.CashDetails.CashOut.amount) > 0)
            {
                sales.Add(AddCashout(operatorSession.CashDetails.CashOut, checkInfo, ref sequenceNo));
            }

            if (operatorSession.CashDetails.Reduction != null)
            {
                sales.AddRange(AddReductions(operatorSession.CashDetails.Reduction, checkInfo, ref sequenceNo));
            }

            return sales;
        }
        /// <summary>
        /// The header uses sequence 0 and quantity 0 with the given poll amount. It copies _flag
        /// and _transactionVersion as they stand at call time.
        /// </summary>
        private Sales AddHeader(Check checkInfo, decimal pollAmount)
        {
            var result = new Sales(
                long.MinValue,
                NewReports.GetRecordType(SalesRecordType.Header),
                checkInfo.TransactionId,
                string.Empty,
                checkInfo.EntityId,
                checkInfo.RegisterId,
                checkInfo.PollDate,
                0d,
                pollAmount,
                checkInfo.ClerkId,
                checkInfo.ClerkName,
                string.Empty,
                0,
                0L,
                string.Empty,
                0,
                _flag,
                0,
                0,
                string.Empty,
                DateTime.Now,
                string.Empty,
                checkInfo.POSTransactionId,
                _transactionVersion,
                string.Empty,
                long.MinValue,
                checkInfo.BusinessDay,
                null);

            return result;
        }
        /// <summary>
        /// Adds one CashInDrawers record per tender found in tenderTypes. Unknown tender ids are
        /// skipped without using up a sequence number. The amount is drawerAmount minus
        /// initialFloat, so 300 in the drawer with a float of 100 records 200.
        /// </summary>
        private List<Sales> AddTenders(CashDetailsTender[] tenders, Check checkInfo, ref int sequenceNo)
        {
            var sales = new List<Sales>();
            foreach (var tender in tenders)
            {
                var name = string.Empty;
                // The looked-up tender name fills the text field that AddCashout fills with
                // "CASHOUT".
                if (tenderTypes.TryGetValue(tender.id.Trim(), out name))
                {
                    sales.Add(new Sales(
                        long.MinValue,
                        NewReports.GetRecordType(SalesRecordType.Financial),
                        checkInfo.TransactionId,
                        FinancialRecordSubType.CashInDrawers.ToString(),
                        checkInfo.EntityId,
                        checkInfo.RegisterId,
                        checkInfo.PollDate,
                        1d,
                        tender.drawerAmount - tender.initialFloat,
                        checkInfo.ClerkId,
                        checkInfo.ClerkName,
                        string.Empty,
                        0,
                        0L,
                        name,
                        ++sequenceNo,
                        _flag,
                        0,
                        0,
                        string.Empty,
                        DateTime.Now,
                        FinancialRecordSubType.CashInDrawers.ToString(),
                        checkInfo.POSTransactionId,
                        _transactionVersion,
                        string.Empty,
                        long.MinValue,
                        checkInfo.BusinessDay,
                        null));
                }
            }

            return sales;
        }
        /// <summary>
        /// Produces one CashRefundsToGuests record from overringAmount whenever a Void element
        /// exists, even when the amount is zero.
        /// </summary>
        private Sales AddRefunds(CashDetailsVoid refunds, Check checkInfo, ref int sequenceNo)
        {
            var result = new Sales(
                long.MinValue,
                NewReports.GetRecordType(SalesRecordType.Financial),
                checkInfo.TransactionId,
                FinancialRecordSubType.CashRefundsToGuests.ToString(),
                checkInfo.EntityId,
                checkInfo.RegisterId,
                checkInfo.PollDate,
                1d,
                refunds.overringAmount,
                checkInfo.ClerkId,
                checkInfo.ClerkName,
                string.Empty,
                0,
                0L,
                string.Empty,
                ++sequenceNo,
                _flag,
                0,
                0,
                string.Empty,
                DateTime.Now,
                FinancialRecordSubType.CashRefundsToGuests.ToString(),
                checkInfo.POSTransactionId,
                _transactionVersion,
                string.Empty,
                long.MinValue,
                checkInfo.BusinessDay,
                null);

            return result;
        }
        /// <summary>
        /// Records the cash out under the same CashInDrawers subtype as tenders. The "CASHOUT" text
        /// in place of a tender name tells them apart.
        /// </summary>
        private Sales AddCashout(CashDetailsCashOut cashout, Check checkInfo, ref int sequenceNo)
        {
            var result = new Sales(
                long.MinValue,
                NewReports.GetRecordType(SalesRecordType.Financial),
                checkInfo.TransactionId,
                FinancialRecordSubType.CashInDrawers.ToString(),
                checkInfo.EntityId,
                checkInfo.RegisterId,
                checkInfo.PollDate,
                1d,
                Convert.ToDecimal(cashout.amount),
                checkInfo.ClerkId,
                checkInfo.ClerkName,
                string.Empty,
                0,
                0L,
                "CASHOUT",
                ++sequenceNo,
                _flag,
                0,
                0,
                string.Empty,
                DateTime.Now,
                FinancialRecordSubType.CashInDrawers.ToString(),
                checkInfo.POSTransactionId,
                _transactionVersion,
                string.Empty,
                long.MinValue,
                checkInfo.BusinessDay,
                null);

            return result;
        }
        /// <summary>
        /// Adds up to three discount records, each only when its amount is greater than 0, with
        /// quantity taken from the matching count field. For example, with the three amounts at 0,
        /// 5 and 3, only the before-total and after-total item records are added, with the next two
        /// sequence numbers.
        /// </summary>
        private List<Sales> AddReductions(CashDetailsReduction reductions, Check checkInfo, ref int sequenceNo)
        {
            var sales = new List<Sales>();

            if (reductions.redsAmtAfterTotal > 0)
            {
                sales.Add(new Sales(
                    long.MinValue,
                    NewReports.GetRecordType(SalesRecordType.Financial),
                    checkInfo.TransactionId,
                    FinancialRecordSubType.DiscountsRedemptionsAfterTotal.ToString(),
                    checkInfo.EntityId,
                    checkInfo.RegisterId,
                    checkInfo.PollDate,
                    Convert.ToDouble(reductions.redsAfterTotal),
                    reductions.redsAmtAfterTotal,
                    checkInfo.ClerkId,
                    checkInfo.ClerkName,
                    string.Empty,
                    0,
                    0L,
                    string.Empty,
                    ++sequenceNo,
                    _flag,
                    0,
                    0,
                    string.Empty,
                    DateTime.Now,
                    FinancialRecordSubType.DiscountsRedemptionsAfterTotal.ToString(),
                    checkInfo.POSTransactionId,
                    _transactionVersion,
                    string.Empty,
                    long.MinValue,
                    checkInfo.BusinessDay,
                    null));
            }

            if (reductions.amountBeforeTotal > 0)
            {
                sales.Add(new Sales(
                    long.MinValue,
                    NewReports.GetRecordType(SalesRecordType.Financial),
                    checkInfo.TransactionId,
                    FinancialRecordSubType.DiscountsItemsBeforeTotal.ToString(),
                    checkInfo.EntityId,
                    checkInfo.RegisterId,
                    checkInfo.PollDate,
                    Convert.ToDouble(reductions.itemsBeforeTotal),
                    reductions.amountBeforeTotal,
                    checkInfo.ClerkId,
                    checkInfo.ClerkName,
                    string.Empty,
                    0,
                    0L,
                    string.Empty,
                    ++sequenceNo,
                    _flag,
                    0,
                    0,
                    string.Empty,
                    DateTime.Now,
                    FinancialRecordSubType.DiscountsItemsBeforeTotal.ToString(),
                    checkInfo.POSTransactionId,
                    _transactionVersion,
                    string.Empty,
                    long.MinValue,
                    checkInfo.BusinessDay,
                    null));
            }

            if (reductions.amountAfterTotal > 0)
            {
                sales.Add(new Sales(
                    long.MinValue,
                    NewReports.GetRecordType(SalesRecordType.Financial),
                    checkInfo.TransactionId,
                    FinancialRecordSubType.DiscountsItemsAfterTotal.ToString(),
                    checkInfo.EntityId,
                    checkInfo.RegisterId,
                    checkInfo.PollDate,
                    Convert.ToDouble(reductions.itemsAfterTotal),
                    reductions.amountAfterTotal,
                    checkInfo.ClerkId,
                    checkInfo.ClerkName,
                    string.Empty,
                    0,
                    0L,
                    string.Empty,
                    ++sequenceNo,
                    _flag,
                    0,
                    0,
                    string.Empty,
                    DateTime.Now,
                    FinancialRecordSubType.DiscountsItemsAfterTotal.ToString(),
                    checkInfo.POSTransactionId,
                    _transactionVersion,
                    string.Empty,
                    long.MinValue,
                    checkInfo.BusinessDay,
                    null));
            }

            return sales;
        }
        /// <summary>
        /// Assumes ProductSales, NonProductSales and GiftCouponSales are not null, because only
        /// their Cash members are checked. The header carries the statistic's net cash amount, and
        /// the sequence numbers restart at 1 for each statistic.
        /// </summary>
        private List<Sales> AddCashTotals(Check checkInfo, CashTotals cashTotals)
        {
            var sales = new List<Sales>();

            sales.Add(AddHeader(checkInfo, cashTotals.Cash.netAmount));

            var sequenceNo = 0;

            if (cashTotals.ProductSales.Cash != null)
            {
                sales.AddRange(ProcessCashTotals(cashTotals.ProductSales.Cash, checkInfo, ref sequenceNo, FinancialRecordSubType.CashTotal.ToString()));
            }

            if (cashTotals.NonProductSales.Cash != null)
            {
                sales.AddRange(ProcessCashTotals(cashTotals.NonProductSales.Cash, checkInfo, ref sequenceNo, FinancialRecordSubType.NonProductSales.ToString()));
            }

            if (cashTotals.GiftCouponSales.Cash != null)
            {
                sales.AddRange(ProcessCashTotals(cashTotals.GiftCouponSales.Cash, checkInfo, ref sequenceNo, FinancialRecordSubType.GiftCouponSale.ToString()));
            }

            return sales;
        }
        /// <summary>
        /// Adds one record of the given subtype for the net amount, then one ProductTax record per
        /// tax entry, each taking the next sequence number. Starting from 0, a product total with
        /// two taxes uses 1 to 3, and the non-product total then starts at 4.
        /// </summary>
        private List<Sales> ProcessCashTotals(Cash cash, Check checkInfo, ref int sequenceNo, string cashTotalSubType)
        {
            var sales = new List<Sales>();

            sales.Add(new Sales(
                long.MinValue,
                NewReports.GetRecordType(SalesRecordType.Financial),
                checkInfo.TransactionId,
                cashTotalSubType,
                checkInfo.EntityId,
                checkInfo.RegisterId,
                checkInfo.PollDate,
                1d,
                cash.netAmount,
                checkInfo.ClerkId,
                checkInfo.ClerkName,
                string.Empty,
                0,
                0L,
                string.Empty,
                ++sequenceNo,
                _flag,
                0,
                0,
                string.Empty,
                DateTime.Now,
                cashTotalSubType,
                checkInfo.POSTransactionId,
                _transactionVersion,
                string.Empty,
                long.MinValue,
                checkInfo.BusinessDay,
                null));

            // A null Tax array adds no tax records. The total record above is still added.
            if (cash.Tax != null)
            {
                foreach (var tax in cash.Tax)
                {
                    sales.Add(new Sales(
                        long.MinValue,
                        NewReports.GetRecordType(SalesRecordType.Financial),
                        checkInfo.TransactionId,
                        FinancialRecordSubType.ProductTax.ToString(),
                        checkInfo.EntityId,
                        checkInfo.RegisterId,
                        checkInfo.PollDate,
                        1d,
                        tax.taxAmount,
                        checkInfo.ClerkId,
                        checkInfo.ClerkName,
                        string.Empty,
                        0,
                        0L,
                        string.Empty,
                        ++sequenceNo,
                        _flag,
                        0,
                        0,
                        string.Empty,
                        DateTime.Now,
                        FinancialRecordSubType.ProductTax.ToString(),
                        checkInfo.POSTransactionId,
                        _transactionVersion,
                        string.Empty,
                        long.MinValue,
                        checkInfo.BusinessDay,
                        null));
                }
            }

            return sales;
        }
        #endregion
    }
}
