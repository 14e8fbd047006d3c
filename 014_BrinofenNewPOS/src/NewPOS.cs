using System;
using System.Text;
using System.Data.SqlClient;
using System.Collections.Generic;
using System.IO;
using Brinofen.NewPOS.Configuration;
using Brinofen.NewPOS.Utilities;
using Brinofen.NewPOS.ReportClasses;
using RENVATEC.Utilities;



namespace Brinofen.NewPOS
{
    /// <summary>
    /// Plugin for NewPOS reporting application
    /// </summary>
    public class NewPOS
    {
        #region Private-Members

        /// <summary>
        /// Keyed by the report file's full path. Process builds a new dictionary on each run and
        /// releases it in its finally block.
        /// </summary>
        Dictionary<string, Brinofen.NewPOS.ReportClasses.INewReport> _reports;
        /// <summary>
        /// Maps a report file's full path to the hash it had when its rows were last written. It
        /// lives as long as the instance, so across Process calls an unchanged file is skipped and
        /// a changed file is loaded again.
        /// </summary>
        Dictionary<string, string> _cachedReports;
        List<int> _registerList;
        DateTime _queryDate;
        string _exportFilePath;
        string _registerListFile;
        string _rpcUrl;
        NewPOSDataRetrievalMethod _dataRetrievalMethod;

        /// <summary>
        /// Static, so every instance shares it. The last constructor to run sets the table version
        /// sent with every CMU request.
        /// </summary>
        private static int _tableVersion;

        #endregion // Private-Members

        #region NewCMU Request/RPC
        /// <summary>
        /// Static and read by the static request methods, so the pipe name set by the most recently
        /// constructed instance is the one all requests use.
        /// </summary>
        private static string _pipename = String.Empty;
        private const string _requestOperation = "R";
        private string _rpcServerIP = String.Empty;
        private const string _rpcUrlFormat = "http://{0}/goform/NPxml-rpc";

        /// <summary>
        /// Static like the pipe name. GetLastQueryDate, SetLastQueryDate and every inserted row use
        /// the entity id from the last constructed instance.
        /// </summary>
        private static int _entityId = 0;
        #endregion

        #region Public-Methods

        /// <summary>
        /// Constructor of NewPOS using RPC
        /// </summary>
        /// <param name="entityId"></param>
        /// <param name="connectionString"></param>
        /// <param name="registerListFile"></param>
        /// <param name="rpcServerIP"></param>
        public NewPOS(int entityId, string connectionString, string registerListFile, string rpcServerIP, int tableVersion)
        {
            // The hash cache is created once here rather than in Process, so already-loaded files
            // are remembered between runs.
            _cachedReports = new Dictionary<string, string>();

            _entityId = entityId;
            _connectionString = connectionString;
            _exportFilePath = string.Empty;
            _registerListFile = registerListFile;
            _pipename = string.Empty;
            _rpcServerIP = rpcServerIP;
            _tableVersion = tableVersion;
            _rpcUrl = string.Format(_rpcUrlFormat, _rpcServerIP);
            _dataRetrievalMethod = NewPOSDataRetrievalMethod.XMLRPC;

            // Without a register list no report can be requested, so construction fails outright
            // instead of leaving an unusable instance.
            if (!File.Exists(_registerListFile))
            {
                throw new MxException(String.Format("Fatal error! POS list file:[{0}] does not exist. Can not process NewPOS data without list of connected registers.", _registerListFile));
            }
        }

        /// <summary>
        /// Constructor of NewPOS
        /// </summary>
        /// <param name="entityId"></param>
        /// <param name="connectionString"></param>
        /// <param name="exportFilePath"></param>
        /// <param name="registerListFile"></param>
        public NewPOS(int entityId, string connectionString, string exportFilePath, string registerListFile, string pipename, int tableVersion)
        {
            _cachedReports = new Dictionary<string, string>();

            _entityId = entityId;
            _connectionString = connectionString;
            _exportFilePath = exportFilePath;
            _registerListFile = registerListFile;
            _pipename = pipename;
            _rpcServerIP = string.Empty;
            _tableVersion = tableVersion;
            _dataRetrievalMethod = NewPOSDataRetrievalMethod.NewCMU;

            if (!File.Exists(_registerListFile))
            {
                throw new MxException(String.Format("Fatal error! POS list file:[{0}] does not exist. Can not process NewPOS data without list of connected registers.", _registerListFile));
            }

            // Reports are written to and read from this directory, so it is created if missing
            // rather than failing later in GetFiles.
            if (!Directory.Exists(_exportFilePath))
            {
                LogEvent.LogInfo("Export file path does not exist. Creating path:[{0}]", _exportFilePath);
                Directory.CreateDirectory(_exportFilePath);
            }
            
            // Settings are loaded before report settings are updated. Only this constructor does
            // either.
            PosDBSettings.LoadSettings();
            NewReports.UpdateSettings();
        }

        public bool Process(DateTime queryDate)
        {
            bool success = true;

            try
            {
                // A fresh dictionary per run, so reports from a previous run are never processed
                // twice in memory.
                _reports = new Dictionary<string, INewReport>();
                _queryDate = queryDate;

                // The register file is reread on every run. If it yields no registers, the
                // previous run's list is reused.
                _registerList = GetRegisterList();

                // Request each report from NewCMU
                GetReport(NewPOSReport.WWS_InternationalProductMix);
                // The return value is ignored. A failure for one register stops further requests
                // of that report type only, and the next type is still requested.
                GetReport(NewPOSReport.WWS_HourlySales);
                GetReport(NewPOSReport.WWS_InternationalCash);
                GetReport(NewPOSReport.WWS_InternationalCashout);
                GetReport(NewPOSReport.WWS_AddOnSales);
                GetReport(NewPOSReport.WWS_NewHourlySales);
                
                // Load each report
                LoadReport(NewPOSReport.WWS_InternationalProductMix);
                // The return value is ignored. Files that fail to load are logged one by one and
                // left out of _reports.
                LoadReport(NewPOSReport.WWS_HourlySales);
                LoadReport(NewPOSReport.WWS_InternationalCash);
                LoadReport(NewPOSReport.WWS_InternationalCashout);
                LoadReport(NewPOSReport.WWS_AddOnSales);
                LoadReport(NewPOSReport.WWS_NewHourlySales);

                // For each summary dicrectory
                foreach (INewReport report in _reports.Values)
                {
                    // Parse the rows, add the rows to the db
                    bool result = report.AddSummaryReport();

                    // Was there an error
                    if (result)
                    {
                        // Mark the file as loaded
                        if (_cachedReports.ContainsKey(report.Filename))
                        {
                            // The hash is recorded only after AddSummaryReport reports success. A
                            // file whose rows failed is seen as new again and retried on the next
                            // run.
                            _cachedReports[report.Filename] = report.FileHash;
                        }
                        else
                        {
                            _cachedReports.Add(report.Filename, report.FileHash);
                        }

                        // At least one file was updated
                        success = true;
                    }
                }
            }
            catch (Exception ex)
            {
                // An exception here stops the remaining reports in this run and makes Process
                // return false. Reports already written are not undone here.
                LogEvent.LogException(ex, "Exception occurred procesing data for NewPOS.");
                success = false;
            }
            finally
            {
                // Dispose the reports
                if (_reports != null)
                {
                    // Runs on success and on failure, so every loaded report is disposed before
                    // the next run builds its own set.
                    foreach (INewReport report in _reports.Values)
                    {
                        report.Dispose();
                    }

                    _reports.Clear();
                    _reports = null;
                }
            }

            // Return success/failure
            return success;
        }

        /// <summary>
        /// Returns the last query date in tbStoreInfo as UTC time to retrieve
        /// POS data from the sites
        /// </summary>
        /// <returns></returns>
        public DateTime GetLastQueryDate()
        {
            // DateTime.MinValue is the result whenever the date cannot be read. That includes a
            // missing StoreID row or a NULL LastDate, because the cast throws and is caught.
            DateTime date = DateTime.MinValue;

            try
            {
                // Open the connection
                OpenConnection();

                // Build the sql
                StringBuilder sql = new StringBuilder(1024);

                // Add to the sql
                sql.AppendLine("SELECT LastDate FROM tbStoreInfo ");
                sql.AppendLine("WHERE StoreID=@EntityID ");

                // Create the command
                SqlCommand cmd = new SqlCommand(sql.ToString(), _connection, _transaction);

                // The store is matched on the static entity id, the one set by the last
                // constructed instance.
                cmd.Parameters.AddWithValue("@EntityID", _entityId);

                // Get the date
                date = (DateTime) cmd.ExecuteScalar();
            }
            catch (Exception ex)
            {
                LogEvent.LogException(ex, "Exception occurred getting the last query date from tbStoreInfo.");
                date = DateTime.MinValue;
            }
            finally
            {
                // Close the connection
                CloseConnection();
            }

            // Return the date
            return date;
        }

        /// <summary>
        /// Updates the last query date in tbStoreInfo when the POS data
        /// was pulled.
        /// </summary>
        /// <param name="lastQueryDate"></param>
        public void SetLastQueryDate(DateTime lastQueryDate)
        {
            try
            {
                // Open the connection
                OpenConnection();

                // Create the command
                SqlCommand cmd = new SqlCommand("UPDATE tbStoreInfo SET LastDate=@LastDate WHERE StoreID=@EntityID", _connection, _transaction);
                // If no tbStoreInfo row matches the entity id, the update affects nothing and no
                // error is raised.
                cmd.Parameters.AddWithValue("@LastDate", lastQueryDate);
                cmd.Parameters.AddWithValue("@EntityID", _entityId);

                // Run the command
                cmd.ExecuteNonQuery();
            }
            catch (Exception ex)
            {
                // Failures are only logged. The caller gets no signal that the date was not saved.
                LogEvent.LogException(ex, "Exception occurred updating the last query date in tbStoreInfo.");
            }
            finally
            {
                // Close the connection
                CloseConnection();
            }
        }

        #endregion // Public-Methods

        #region Private-Methods

        /// <summary>
        /// Gets the register list from the register list file
        /// </summary>
        /// <returns></returns>
        private List<int> GetRegisterList()
        {
            List<int> registerList = new List<int>();

            try
            {
                using (FileStream fs = File.OpenRead(_registerListFile))
                {
                    StreamReader sr = new StreamReader(fs);

                    string line = string.Empty;
                    while ((line = sr.ReadLine()) != null)
                    {
                        // Is this line commented out
                        if (line.IndexOf(";") != 0)
                        {
                            // Split the input
                            string[] parts = line.Split(new char[] { ',' });

                            // The int to hold the register id
                            Int32 registerId = 0;

                            // Is this a register number
                            if (parts.Length >= 1 && Int32.TryParse(parts[0], out registerId))
                            {
                                // Add to the register list
                                registerList.Add(registerId);
                            }
                        }
                    }
                    // Lines before a read error are kept, because the exception is caught below
                    // and the partial list is still checked.
                    sr.Close();
                }
            }
            catch (Exception ex)
            {
                LogEvent.LogException(ex, "Exception occurred getting list of connected registers. Fatal error! can not get NewPOS data without register list.");
            }

            // An empty result falls back to the list from the previous run. On the first run there
            // is none, so an empty list is returned and no reports are requested.
            if (registerList.Count <= 0)
            {
                // is there a previous register list that we can use to attempt to fetch
                // the data from
                if (_registerList != null && _registerList.Count > 0)
                {
                    LogEvent.LogWarning("Failed to get list of registers from file:[{0}]. There are ({1}) registers already listed in memory. Will attempt to process using this list.",
                        _registerListFile, _registerList.Count);
                    return _registerList;
                }
            }

            return registerList;
        }
        
        /// <summary>
        /// Loads all the report files into memory from the export directory
        /// </summary>
        /// <param name="reportType"></param>
        /// <returns></returns>
        private bool LoadReport(NewPOSReport reportType)
        {
            string folderPath = _exportFilePath;
            bool isOkToReturn = true;
            DirectoryInfo dirInfo = new DirectoryInfo(folderPath);
            // Matches every register's file for this report type and date. With register 3,
            // CreateReportFileName yields "<ReportType>_<yyyyMMdd>_3.xml.rar", which this "*"
            // pattern covers. Path.GetFileName leaves just the name for the search.
            var filterFileName = Path.GetFileName(String.Format("{0}_{1:yyyyMMdd}_*.xml.rar", reportType.ToString(), _queryDate));
            foreach (var file in dirInfo.GetFiles(filterFileName))
            {
                INewReport newReport = null;
                try
                {
                    // Get the new report instance
                    newReport = NewReports.CreateReport(reportType, file.FullName);

                    // Is there a report
                    if (newReport == null)
                    {
                        // Move to the next one
                        continue;
                    }

                    // Does this file already exist
                    if (newReport.FileHash == string.Empty)
                    {
                        LogEvent.LogWarning("Loaded report of type:[{0}]. Was unable to get report hash value. File:[{1}]",
                            reportType.ToString(), file.FullName);

                        // Move on to the next one
                        continue;
                    }
                    else if (_cachedReports.ContainsKey(file.FullName) && _cachedReports[file.FullName] == newReport.FileHash)
                    {
                        // Move on to the next one
                        continue;
                    }

                    // Load the report and add the records to the database
                    newReport.ParseReport();

                    // Add the report to the list of reports to process
                    _reports.Add(file.FullName, newReport);

                }
                catch (Exception ex)
                {
                    LogEvent.LogException(ex, "Exception occurred processing register report file [{0}] of report type:[{1}]",
                        file.FullName, reportType.ToString());

                    // A failing file marks the result false but does not stop the remaining files
                    // of this type.
                    isOkToReturn = false;
                }
            }
            return isOkToReturn;
        }

        /// <summary>
        /// Process GetReport for NewCMU.
        /// </summary>
        /// <param name="reportType"></param>
        /// <returns></returns>
        private bool GetReport(NewPOSReport reportType)
        {
            foreach (int reg in _registerList)
            {
                // The file name built here must follow the same
                // "<type>_<yyyyMMdd>_<register>.xml.rar" pattern that LoadReport searches for
                // later.
                string fileName = CreateReportFileName(reportType, reg);

                if (!RequestCMU(reportType, _queryDate, reg, fileName))
                {
                    LogEvent.LogWarning("Failed to get report:[{0}] for registerId:[{1}] for date:[{2:yyyyMMdd}]",
                        reportType.ToString(), reg, _queryDate);
                    // Stops at the first register that fails. Later registers in the list are not
                    // asked for this report type.
                    return false;
                }
            }

            return true;
        }

        /// <summary>
        /// Requests a report from NewCMU
        /// </summary>
        /// <param name="reportID"></param>
        /// <param name="queryDate"></param>
        /// <param name="registerId"></param>
        /// <param name="exportFileName"></param>
        /// <returns></returns>
        internal static bool RequestCMU(NewPOSReport reportID, DateTime queryDate, int registerId, string exportFileName)
        {
            MxServerRequest request = new MxServerRequest();

            request.RequestType = (int)MxRequestType.MXREQUEST_CMU_REQUEST;
            request.CMU.ReportID = (int)reportID;
            request.CMU.QueryDate = queryDate.ToString("yyyyMMdd");
            request.CMU.RegisterID = registerId;
            request.CMU.ExportFileName = exportFileName;
            request.CMU.Operation = NewPOS._requestOperation;
            request.CMU.TableVersion = NewPOS._tableVersion;
            // Cleared before sending so that any nonzero code afterwards comes from the reply.
            request.CMU.ResponseCode = 0;

            // False means only that the pipe exchange failed. A reply carrying an error code still
            // returns true and is only logged.
            if (!NamedPipeClient.RequestData(_pipename, ref request))
            {
                return false;
            }

            // Log the response
            LogResponse(request.CMU);

            return true;
        }

        /// <summary>
        /// On failure, both outputs are set to empty and zero so callers always receive defined
        /// values.
        /// </summary>
        internal static bool RequestINI(string section, string variable, out string value, out int configurationSet)
        {
            MxServerRequest request = new MxServerRequest();

            request.RequestType = (int)MxRequestType.MXREQUEST_INI_CONFIGURATION;
            request.INI.Section = section;
            request.INI.Variable = variable;

            if (!NamedPipeClient.RequestData(_pipename, ref request))
            {
                value = String.Empty;
                configurationSet = 0;
                return false;
            }
            
            value = request.INI.Value;
            // The reply's response code is handed back as the configuration-set value.
            configurationSet = request.INI.ResponseCode;

            return true;
        }

        /// <summary>
        /// Logs an error only.
        /// </summary>
        /// <param name="response"></param>
        private static void LogResponse(CMUData response)
        {
            // Only the four codes listed are logged. Any other code, including success, passes
            // silently.
            CMUResponseCode result = (CMUResponseCode)response.ResponseCode;
            switch (result)
            {
                case CMUResponseCode.ERROR_COMMANDCODENOTRECOGNIZED:// 4190449	-wrong data format
                case CMUResponseCode.ERROR_REQUESTEDDATANOTFOUND:// 4190450	-wrong report id
                case CMUResponseCode.ERROR_DOWNLOADERROR:// 4190451	-wrong request operation
                case CMUResponseCode.ERROR_PASSWORDNOTVALID:// 4144959	-Get file
                    LogEvent.LogError("NewPOS error: NewCMU returned response code {0} ({1}) for request:- Report#:({2}) POS#:({3}) Date:({4})", response.ResponseCode, (((CMUResponseCode)response.ResponseCode).ToString()), response.ReportID, response.RegisterID, response.QueryDate);
                    break;
                default:
                    break;
            }
        }

        private string CreateReportFileName(NewPOSReport reportID, int registerId)
        {
            // The file goes into the export directory. With the XMLRPC constructor that directory
            // is empty, so the path is relative.
            return Path.Combine(_exportFilePath, String.Format("{0}_{1:yyyyMMdd}_{2}.xml.rar", reportID.ToString(), _queryDate, registerId));
        }

        internal static string ReadFile(string filePath)
        {
            using (FileStream fs = File.OpenRead(filePath))
            {
                byte[] data = new byte[fs.Length];
                // FileStream.Read may return fewer bytes than asked, so reading loops until the
                // expected length is reached or Read returns 0 at end of file.
                int toRead = (int)fs.Length;
                int total = 0;

                // Keep reading the file until we get it all.
                while (toRead > 0)
                {
                    int read = fs.Read(data, total, toRead);
                    if (read == 0)
                    {
                        break;
                    }

                    total += read;
                    toRead -= read;
                }

                // A short read is logged but not fatal. The buffer keeps its full length, and the
                // unread tail stays zero-filled.
                if (total != fs.Length)
                {
                    LogEvent.LogWarning("Warning: invalid amount of bytes read ({0}) from file:[{1}], expected ({2}). Will attempt to continue",
                        total, filePath, toRead);
                }

                if (data == null)
                {
                    return string.Empty;
                }

                // The file content is decompressed as ASCII text. A null result becomes an empty
                // string, so callers never get null.
                string text = mod_RENVATEC_Compression.DecompressString(data, Encoding.ASCII, (CompressionFormat)1);
                return (text != null ? text : string.Empty);
            }
        }

        #endregion // Private-Methods

        #region Data-Construct

        /// <summary>
        /// Connection and transaction are static, shared by every instance and by all the static
        /// helpers below.
        /// </summary>
        private static string _connectionString;
        private static SqlConnection _connection;
        private static SqlTransaction _transaction;

        internal string ConnectionString
        {
            get { return _connectionString; }
        }

        internal SqlConnection Connection
        {
            get { return _connection; }
        }

        internal SqlTransaction Transaction
        {
            get { return _transaction; }
        }

        internal int EntityId
        {
            get { return _entityId; }
        }

        /// <summary>
        /// Opens the connection to the database
        /// </summary>
        internal static void OpenConnection()
        {
            // A connection object is created only when none exists. CloseConnection nulls it, so
            // each open after a close gets a new one.
            if (_connection == null)
            {
                // Create a new connection
                _connection = new SqlConnection(_connectionString);
            }

            // Open the connection
            _connection.Open();
        }

        /// <summary>
        /// Closes the connection to the database
        /// </summary>
        internal static void CloseConnection()
        {
            // Do we have a connection
            if (_connection != null)
            {
                // Close the connection
                _connection.Close();
                // After disposal the reference is cleared, which lets OpenConnection and
                // BeginTransaction recognize that a new connection is needed.
                _connection.Dispose();
                _connection = null;
            }
        }

        /// <summary>
        /// Begins a sql transaction
        /// </summary>
        internal static void BeginTransaction()
        {
            // Do we have a connection
            if (_connection == null)
            {
                // Open the connection
                OpenConnection();
            }

            // Create a new transaction
            _transaction = _connection.BeginTransaction();
        }

        /// <summary>
        /// Ends the current sql transaction
        /// </summary>
        /// <param name="commit"></param>
        internal static void EndTransaction(bool commit)
        {
            // Do we commit the changes
            if (commit)
            {
                // Commit
                _transaction.Commit();
            }
            else
            {
                // Rollback
                _transaction.Rollback();
            }
        }

        /// <summary>
        /// Returns true if the transactionId/registerId/pollDate combo
        ///   is unique
        /// </summary>
        /// <param name="registerId"></param>
        /// <param name="pollDate"></param>
        /// <param name="transactionId"></param>
        /// <returns></returns>
        internal static bool CheckUnique(int registerId, DateTime pollDate, NewPOSReport reportType)
        {
            // The report type's numeric value serves as the transaction id, so at most one row per
            // report type, register and poll date counts as unique.
            return CheckUnique(registerId, pollDate, (long)reportType);
        }

        /// <summary>
        /// Returns true if the transactionId/registerId/pollDate combo
        ///   is unique
        /// </summary>
        /// <param name="registerId"></param>
        /// <param name="pollDate"></param>
        /// <param name="transactionId"></param>
        /// <returns></returns>
        internal static bool CheckUnique(int registerId, DateTime pollDate, long transactionId)
        {
            bool unique = true;

            try
            {
                // Build the sql
                StringBuilder sql = new StringBuilder(1024);

                // Add to the sql
                sql.AppendLine("SELECT TOP 1 SalesMainID FROM tbSalesMain ");
                sql.AppendLine("WHERE TransactionID=@TransactionID ");
                sql.AppendLine("AND RegisterID=@RegisterID ");
                sql.AppendLine("AND PollDate=@PollDate ");

                // Create the command
                SqlCommand cmd = new SqlCommand(sql.ToString(), _connection, _transaction);

                // Add the parameters
                cmd.Parameters.AddWithValue("@TransactionID", transactionId);
                cmd.Parameters.AddWithValue("@RegisterID", registerId);
                // The poll date is sent as text like "yyyy-MMM-dd HH:mm:ss", with the month
                // abbreviated under the current culture and no milliseconds. Stored values with
                // fractional seconds will not match.
                cmd.Parameters.AddWithValue("@PollDate", pollDate.ToString("yyyy-MMM-dd HH:mm:ss"));

                // Run the command
                object obj = cmd.ExecuteScalar();

                // Is this unique
                if (obj != null && (long)obj > 0)
                {
                    // No it isn't
                    unique = false;
                }
            }
            catch (Exception ex)
            {
                LogEvent.LogException(ex, "Exception occurred checking if transaction was unique for registerId:[{0}] pollDate:[{1:yyyy-MMM-dd HH:mm:ss}] transactionId:[{2}]",
                    registerId, pollDate, transactionId);
                // An error while checking counts as unique, so the caller goes on and inserts the
                // row.
                unique = true; // ok to insert new row is an exception occur 
            }

            return unique;
        }

        /// <summary>
        /// Returns true if the transactionId/registerId/pollDate combo
        ///   is unique. For test purposes to allow to update duplicated summary record
        /// </summary>
        /// <param name="registerId"></param>
        /// <param name="pollDate"></param>
        /// <param name="transactionId"></param>
        /// <returns></returns>
        internal static bool CheckUniqueSummary(SummaryType type, int registerId, DateTime pollDate, DateTime reportTime, NewPOSReport reportType)
        {
            return CheckUniqueSummary(type, registerId, pollDate, reportTime, (long)reportType);
        }

        /// <summary>
        /// Returns true if the transactionId/registerId/pollDate combo
        ///   is unique. 
        /// </summary>
        /// <param name="registerId"></param>
        /// <param name="pollDate"></param>
        /// <param name="transactionId"></param>
        /// <returns></returns>
        internal static bool CheckUniqueSummary(SummaryType type, int registerId, DateTime pollDate, DateTime reportTime, long transactionId)
        {
            // An Update summary must pass both checks, the one for its own report time and the one
            // for a Close row. Any other type is checked only against Close rows.
            if (type == SummaryType.Update)
            {
                if (CheckUniqueSummaryUpdate(registerId, pollDate, reportTime, transactionId) == false)
                {
                    return false;
                }
            }

            // Once a Close summary exists for this register, date and transaction id, no further
            // summary for them is treated as unique.
            return CheckUniqueSummaryClose(registerId, pollDate, transactionId);
        }

        /// <summary>
        /// Returns true if the transactionId/registerId/pollDate combo
        ///   is unique. Special test for batch report "Close" type
        /// </summary>
        /// <param name="registerId"></param>
        /// <param name="pollDate"></param>
        /// <param name="transactionId"></param>
        /// <returns></returns>
        private static bool CheckUniqueSummaryClose(int registerId, DateTime pollDate, long transactionId)
        {
            bool unique = true;

            try
            {
                // Build the sql
                StringBuilder sql = new StringBuilder(1024);

                // Add to the sql
                sql.AppendLine("SELECT TOP 1 SalesMainID FROM tbSalesMain ");
                sql.AppendLine("WHERE TransactionID=@TransactionID ");
                sql.AppendLine("AND RegisterID=@RegisterID ");
                sql.AppendLine("AND PollDate=@PollDate ");
                sql.AppendLine("AND RecordType=@RecordType ");
                sql.AppendLine("AND RecordSubType=@RecordSubType ");

                // Create the command
                SqlCommand cmd = new SqlCommand(sql.ToString(), _connection, _transaction);

                // Add the parameters
                cmd.Parameters.AddWithValue("@TransactionID", transactionId);
                cmd.Parameters.AddWithValue("@RegisterID", registerId);
                cmd.Parameters.AddWithValue("@PollDate", pollDate.ToString("yyyy-MMM-dd HH:mm:ss"));
                cmd.Parameters.AddWithValue("@RecordType", "Summary");
                // Only rows whose subtype text equals the Close member name count as existing.
                cmd.Parameters.AddWithValue("@RecordSubType", SummaryType.Close.ToString());

                // Run the command
                object obj = cmd.ExecuteScalar();

                // Is this unique
                if (obj != null && (long)obj > 0)
                {
                    // No it isn't
                    unique = false;
                }
            }
            catch (Exception ex)
            {
                LogEvent.LogException(ex, "Exception occurred checking if transaction was unique for registerId:[{0}] pollDate:[{1:yyyy-MMM-dd HH:mm:ss}] transactionId:[{2}]",
                    registerId, pollDate, transactionId);
                unique = true; // ok to insert new row is an exception occur 
            }

            return unique;
        }

        /// <summary>
        /// Returns true if the reportTime/registerId/pollDate combo
        ///   is unique. Special test for batch report "Update" type
        ///   The report updates the same type every 5 mins on the hour
        /// </summary>
        /// <param name="registerId"></param>
        /// <param name="pollDate"></param>
        /// <param name="transactionId"></param>
        /// <returns></returns>
        private static bool CheckUniqueSummaryUpdate(int registerId, DateTime pollDate, DateTime reportTime, long transactionId)
        {
            bool unique = true;

            try
            {
                // Build the sql
                StringBuilder sql = new StringBuilder(1024);

                // Add to the sql
                sql.AppendLine("SELECT TOP 1 SalesMainID FROM tbSalesMain ");
                sql.AppendLine("WHERE TransactionID=@TransactionID ");
                sql.AppendLine("AND RegisterID=@RegisterID ");
                sql.AppendLine("AND PollDate=@PollDate ");
                // DateAdded is compared exactly with the report time, so an Update row counts as a
                // duplicate only for the same report time.
                sql.AppendLine("AND DateAdded=@DateAdded ");
                sql.AppendLine("AND RecordType=@RecordType ");
                sql.AppendLine("AND RecordSubType=@RecordSubType ");

                // Create the command
                SqlCommand cmd = new SqlCommand(sql.ToString(), _connection, _transaction);

                // Add the parameters
                cmd.Parameters.AddWithValue("@TransactionID", transactionId);
                cmd.Parameters.AddWithValue("@RegisterID", registerId);
                cmd.Parameters.AddWithValue("@PollDate", pollDate.ToString("yyyy-MMM-dd HH:mm:ss"));
                cmd.Parameters.AddWithValue("@DateAdded", reportTime);
                cmd.Parameters.AddWithValue("@RecordType", "Summary");
                cmd.Parameters.AddWithValue("@RecordSubType", SummaryType.Update.ToString());

                // Run the command
                object obj = cmd.ExecuteScalar();

                // Is this unique
                if (obj != null && (long)obj > 0)
                {
                    // No it isn't
                    unique = false;
                }
            }
            catch (Exception ex)
            {
                LogEvent.LogException(ex, "Exception occurred checking if transaction was unique for registerId:[{0}] pollDate:[{1:yyyy-MMM-dd HH:mm:ss}] transactionId:[{2}]",
                    registerId, pollDate, transactionId);
                // As in the other checks, an error here lets the insert go ahead.
                unique = true; // ok to insert new row is an exception occur 
            }

            return unique;
        }

        /// <summary>
        /// Add a row to the sales main table
        /// </summary>
        /// <param name="pollDate"></param>
        /// <param name="pollCount"></param>
        /// <param name="pollAmount"></param>
        /// <returns></returns>
        internal static bool AddRowDB(string recordType, string recordSubType, int registerId, int clerkId, DateTime pollDate, decimal pollCount, decimal pollAmount, decimal itemTax, int pluCodeId, string pluCode, NewPOSReport reportType)
        {
            // The report type's numeric value becomes the transaction id stored on the row.
            return AddRowDB(recordType, recordSubType, registerId, clerkId, pollDate, pollCount, pollAmount, itemTax, pluCodeId, pluCode, (long)reportType, ServiceType.TakeOut);
        }

        /// <summary>
        /// Add a row to the sales main table
        /// </summary>
        /// <param name="pollDate"></param>
        /// <param name="pollCount"></param>
        /// <param name="pollAmount"></param>
        /// <returns></returns>
        internal static bool AddRowDB(string recordType, string recordSubType, int registerId, int clerkId, DateTime pollDate, decimal pollCount, decimal pollAmount, decimal itemTax, int pluCodeId, string pluCode, NewPOSReport reportType, ServiceType serviceType)
        {
            return AddRowDB(recordType, recordSubType, registerId, clerkId, pollDate, pollCount, pollAmount, itemTax, pluCodeId, pluCode, (long)reportType, ServiceType.TakeOut);
        }

        /// <summary>
        /// Add a row to the sales main table
        /// </summary>
        /// <param name="pollDate"></param>
        /// <param name="pollCount"></param>
        /// <param name="pollAmount"></param>
        /// <returns></returns>
        internal static bool AddRowDB(string recordType, string recordSubType, int registerId, int clerkId, DateTime pollDate, decimal pollCount, decimal pollAmount, decimal itemTax, int pluCodeId, string pluCode, long transactionId)
        {
            return AddRowDB(recordType, recordSubType, registerId, clerkId, pollDate, pollCount, pollAmount, itemTax, pluCodeId, pluCode, transactionId, ServiceType.TakeOut);
        }

        /// <summary>
        /// Add a row to the sales main table
        /// </summary>
        /// <param name="pollDate"></param>
        /// <param name="pollCount"></param>
        /// <param name="pollAmount"></param>
        /// <returns></returns>
        internal static bool AddRowDB(string recordType, string recordSubType, int registerId, int clerkId, DateTime pollDate, decimal pollCount, decimal pollAmount, decimal itemTax, int pluCodeId, string pluCode, long transactionId, ServiceType serviceType)
        {
            bool result = true;

            try
            {
                // Build the sql
                StringBuilder sql = new StringBuilder(1024);

                sql.AppendLine("INSERT INTO tbSalesMain (");

                sql.AppendLine(" RecordType, RecordSubType, TransactionID, EntityID,");
                sql.AppendLine(" RegisterID, PollDate, ClerkID, ClerkName, PollCount, PollAmount,");
                sql.AppendLine(" PLUCodeID, PLUCode, Synced, SequenceNo, Flag, ApplyTax, ItemTax,");
                sql.AppendLine(" PriceLevel, DateAdded, POSTransactionID, TransactionVersion");
                sql.AppendLine(") VALUES (");

                sql.AppendLine(" @RecordType, @RecordSubType, @TransactionID, @EntityID,");
                sql.AppendLine(" @RegisterID, @PollDate, @ClerkID, @ClerkName, @PollCount, @PollAmount,");
                sql.AppendLine(" @PLUCodeID, @PLUCode, @Synced, @SequenceNo, @Flag, @ApplyTax, @ItemTax,");
                // DateAdded takes the database server's current time here, while AddSummaryDB
                // stores the report's own time instead.
                sql.AppendLine(" @PriceLevel, GetDate(), @POSTransactionID, @TransactionVersion");
                sql.AppendLine(")");

                // Create the command
                SqlCommand cmd = new SqlCommand(sql.ToString(), _connection, _transaction);
                cmd.Parameters.AddWithValue("@RecordType", recordType);
                cmd.Parameters.AddWithValue("@RecordSubType", recordSubType);
                cmd.Parameters.AddWithValue("@TransactionID", transactionId);
                cmd.Parameters.AddWithValue("@EntityID", _entityId);
                cmd.Parameters.AddWithValue("@RegisterID", registerId);
                // Stored as the same culture-formatted text as in the uniqueness checks, so those
                // checks can find this row again.
                cmd.Parameters.AddWithValue("@PollDate", pollDate.ToString("yyyy-MMM-dd HH:mm:ss"));
                cmd.Parameters.AddWithValue("@ClerkID", clerkId);
                cmd.Parameters.AddWithValue("@ClerkName", string.Empty);
                cmd.Parameters.AddWithValue("@PollCount", pollCount);
                cmd.Parameters.AddWithValue("@PollAmount", pollAmount);
                cmd.Parameters.AddWithValue("@PLUCodeID", pluCodeId);
                cmd.Parameters.AddWithValue("@PLUCode", pluCode);
                cmd.Parameters.AddWithValue("@Synced", 0);
                cmd.Parameters.AddWithValue("@SequenceNo", 0);
                cmd.Parameters.AddWithValue("@Flag", 0);
                cmd.Parameters.AddWithValue("@ApplyTax", 0);
                cmd.Parameters.AddWithValue("@ItemTax", itemTax);
                cmd.Parameters.AddWithValue("@PriceLevel", 0);
                // POSTransactionID gets the same value as TransactionID.
                cmd.Parameters.AddWithValue("@POSTransactionID", transactionId);
                cmd.Parameters.AddWithValue("@TransactionVersion", 0); // always zero for newpos, for versioning of rows

                // Run the command
                if (cmd.ExecuteNonQuery() <= 0)
                {
                    LogEvent.LogWarning("Failed to add row to the database. No results returned");
                    result = false;
                }
            }
            catch (Exception ex)
            {
                // Log the exception
                LogEvent.LogException(ex, "Exception occurred adding row to database.");
                result = false;
            }

            return result;
        }

        /// <summary>
        /// Add a batch record to the sales main table
        /// </summary>
        /// <param name="recordType"></param>
        /// <param name="recordSubType"></param>
        /// <param name="reportTime"></param>
        /// <param name="registerId"></param>
        /// <param name="clerkId"></param>
        /// <param name="pollDate"></param>
        /// <param name="pollCount"></param>
        /// <param name="pollAmount"></param>
        /// <param name="itemTax"></param>
        /// <param name="pluCodeId"></param>
        /// <param name="pluCode"></param>
        /// <param name="businessDay"></param>
        /// <returns></returns>
        internal static bool AddSummaryDB(SummaryRecordType recordType, string recordSubType, DateTime reportTime, int registerId, int clerkId, DateTime pollDate, decimal pollCount, decimal pollAmount, decimal itemTax, int pluCodeId, string pluCode, NewPOSReport reportType, DateTime businessDay)
        {
            return AddSummaryDB(recordType, recordSubType, reportTime, registerId, clerkId, pollDate, pollCount, pollAmount, itemTax, pluCodeId, pluCode, (long)reportType, businessDay, ServiceType.TakeOut);
        }

        /// <summary>
        /// Add a batch record to the sales main table
        /// </summary>
        /// <param name="recordType"></param>
        /// <param name="recordSubType"></param>
        /// <param name="reportTime"></param>
        /// <param name="registerId"></param>
        /// <param name="clerkId"></param>
        /// <param name="pollDate"></param>
        /// <param name="pollCount"></param>
        /// <param name="pollAmount"></param>
        /// <param name="itemTax"></param>
        /// <param name="pluCodeId"></param>
        /// <param name="pluCode"></param>
        /// <param name="businessDay"></param>
        /// <returns></returns>
        internal static bool AddSummaryDB(SummaryRecordType recordType, string recordSubType, DateTime reportTime, int registerId, int clerkId, DateTime pollDate, decimal pollCount, decimal pollAmount, decimal itemTax, int pluCodeId, string pluCode, NewPOSReport reportType, DateTime businessDay, ServiceType serviceType)
        {
            // Converts the report type to its numeric transaction id and keeps the given service
            // type.
            return AddSummaryDB(recordType, recordSubType, reportTime, registerId, clerkId, pollDate, pollCount, pollAmount, itemTax, pluCodeId, pluCode, (long)reportType, businessDay, serviceType);
        }

        /// <summary>
        /// Add a batch record to the sales main table
        /// </summary>
        /// <param name="recordType"></param>
        /// <param name="recordSubType"></param>
        /// <param name="reportTime"></param>
        /// <param name="registerId"></param>
        /// <param name="clerkId"></param>
        /// <param name="pollDate"></param>
        /// <param name="pollCount"></param>
        /// <param name="pollAmount"></param>
        /// <param name="itemTax"></param>
        /// <param name="pluCodeId"></param>
        /// <param name="pluCode"></param>
        /// <param name="transactionId"></param>
        /// <param name="businessDay"></param>
        /// <returns></returns>
        internal static bool AddSummaryDB(SummaryRecordType recordType, string recordSubType, DateTime reportTime, int registerId, int clerkId, DateTime pollDate, decimal pollCount, decimal pollAmount, decimal itemTax, int pluCodeId, string pluCode, long transactionId, DateTime businessDay)
        {
            return AddSummaryDB(recordType, recordSubType, reportTime, registerId, clerkId, pollDate, pollCount, pollAmount, itemTax, pluCodeId, pluCode, transactionId, businessDay, ServiceType.TakeOut);
        }

        /// <summary>
        /// Add a batch record to the sales main table
        /// </summary>
        /// <param name="recordType"></param>
        /// <param name="recordSubType"></param>
        /// <param name="reportTime"></param>
        /// <param name="registerId"></param>
        /// <param name="clerkId"></param>
        /// <param name="pollDate"></param>
        /// <param name="pollCount"></param>
        /// <param name="pollAmount"></param>
        /// <param name="itemTax"></param>
        /// <param name="pluCodeId"></param>
        /// <param name="pluCode"></param>
        /// <param name="transactionId"></param>
        /// <param name="businessDay"></param>
        /// <returns></returns>
        internal static bool AddSummaryDB(SummaryRecordType recordType, string recordSubType, DateTime reportTime, int registerId, int clerkId, DateTime pollDate, decimal pollCount, decimal pollAmount, decimal itemTax, int pluCodeId, string pluCode, long transactionId, DateTime businessDay, ServiceType serviceType)
        {
            bool result = true;

            try
            {
                // Build the sql
                StringBuilder sql = new StringBuilder(1024);

                sql.AppendLine("INSERT INTO tbSalesMain (");

                sql.AppendLine(" RecordType, RecordSubType, TransactionID, EntityID,");
                sql.AppendLine(" RegisterID, PollDate, ClerkID, ClerkName, PollCount, PollAmount,");
                sql.AppendLine(" PLUCodeID, PLUCode, Synced, SequenceNo, Flag, ApplyTax, ItemTax,");
                sql.AppendLine(" PriceLevel, DateAdded, POSTransactionID, TransactionVersion, BusinessDay");
                sql.AppendLine(") VALUES (");

                sql.AppendLine(" @RecordType, @RecordSubType, @TransactionID, @EntityID,");
                sql.AppendLine(" @RegisterID, @PollDate, @ClerkID, @ClerkName, @PollCount, @PollAmount,");
                sql.AppendLine(" @PLUCodeID, @PLUCode, @Synced, @SequenceNo, @Flag, @ApplyTax, @ItemTax,");
                sql.AppendLine(" @PriceLevel, @DateAdded, @POSTransactionID, @TransactionVersion, @BusinessDay");
                sql.AppendLine(")");

                // Create the command
                SqlCommand cmd = new SqlCommand(sql.ToString(), _connection, _transaction);
                cmd.Parameters.AddWithValue("@RecordType", recordType.ToString());
                cmd.Parameters.AddWithValue("@RecordSubType", recordSubType);
                cmd.Parameters.AddWithValue("@TransactionID", transactionId);
                cmd.Parameters.AddWithValue("@EntityID", _entityId);
                cmd.Parameters.AddWithValue("@RegisterID", registerId);
                cmd.Parameters.AddWithValue("@PollDate", pollDate.ToString("yyyy-MMM-dd HH:mm:ss"));
                cmd.Parameters.AddWithValue("@ClerkID", clerkId);
                cmd.Parameters.AddWithValue("@ClerkName", string.Empty);
                cmd.Parameters.AddWithValue("@PollCount", pollCount);
                cmd.Parameters.AddWithValue("@PollAmount", pollAmount);
                cmd.Parameters.AddWithValue("@PLUCodeID", pluCodeId);
                cmd.Parameters.AddWithValue("@PLUCode", pluCode);
                cmd.Parameters.AddWithValue("@Synced", 0);
                cmd.Parameters.AddWithValue("@SequenceNo", 0);
                cmd.Parameters.AddWithValue("@Flag", 0);
                cmd.Parameters.AddWithValue("@ApplyTax", 0);
                cmd.Parameters.AddWithValue("@ItemTax", itemTax);
                cmd.Parameters.AddWithValue("@PriceLevel", 0);
                // The report time is stored as DateAdded. CheckUniqueSummaryUpdate matches on this
                // column to detect a repeated Update summary.
                cmd.Parameters.AddWithValue("@DateAdded", reportTime);
                cmd.Parameters.AddWithValue("@POSTransactionID", transactionId);
                cmd.Parameters.AddWithValue("@TransactionVersion", 0); // always zero for newpos, for versioning of rows
                // BusinessDay is passed as a DateTime parameter, unlike the poll date, which goes
                // in as formatted text.
                cmd.Parameters.AddWithValue("@BusinessDay", businessDay);

                // Run the command
                if (cmd.ExecuteNonQuery() <= 0)
                {
                    LogEvent.LogWarning("Failed to add row to the database. No results returned");
                    result = false;
                }
            }
            catch (Exception ex)
            {
                // Log the exception
                LogEvent.LogException(ex, "Exception occurred adding row to database.");
                result = false;
            }

            return result;
        }
        #endregion // Data-Construct
    }
}
