/*
 * An MSBuild task that applies folders of SQL scripts to a SQL Server database and records applied
 * scripts in a change-control table. Execute turns FolderSpec into a folder-to-option map and
 * creates one folder manager per entry, passing each the task itself. It then creates or migrates
 * the control table and validates. After that it either rebuilds the control rows (RefreshMeta) or
 * runs the folders, optionally inside one transaction, and copies the applied scripts into a
 * numbered archive folder. The connection string is pushed into the static DataAccess, which the
 * static helpers also set before querying.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Data;
using System.IO;
using System.Text;
using Microsoft.Build.Framework;
using Microsoft.Build.Utilities;
using Brinofen.MSBuild.Data;
using SevenZip;

namespace Brinofen.MSBuild.SqlServerTarget {
	public class SqlVersion : Task {
		/// <summary>
		/// Created once per task instance and exposed through BatchId, so every row stamped with it
		/// belongs to this run.
		/// </summary>
		private readonly Guid _batchId = Guid.NewGuid();
		private string _basePath;
		private Dictionary<string, string> _connectionStringDict;
		/// <summary>
		/// Static, so a value set through any SqlVersion instance is what every instance in the
		/// process reads back.
		/// </summary>
		private static string _connectionString;
		/// <summary>
		/// Keyed by each FolderSpec ItemSpec; a folder listed twice makes Dictionary.Add throw an
		/// ArgumentException during ParseFolderSpec.
		/// </summary>
		private readonly Dictionary<string, FolderProcessOption> _folderProcessMatrix
			= new Dictionary<string, FolderProcessOption>(3);
		/// <summary>
		/// Starts at Low (1) and is read only when the Logger is first built.
		/// </summary>
		private int _logLevel = (int)Brinofen.MSBuild.LogLevels.Low;
		private Logger _logger;
		//holds a x-ref between source and target paths
		private readonly Collection<FolderManager> _folderManagers = new Collection<FolderManager>();
		private readonly Dictionary<string, bool> _fileChangedCache = new Dictionary<string, bool>();


		#region " Constants "

		/// <summary>
		/// Also the object name that GetSchemaVersion looks for in the target database.
		/// </summary>
		internal const string SchemaName                = "__SqlVersion_ChangeControl";
		internal const string DirChanges                = "Changes";
		internal const string DirTSqlCode               = "TsqlCode";
		internal const string DirSetup                  = "Setup";
		internal const string MasterDbName              = "master";
		internal const string SchemaResourceName        = "Brinofen.MSBuild.SqlServerTarget.ControlSchema.sql";
		internal const string ErrNoDirectory            = "[SqlServerTarget.SqlVersion]: The {0} folder '{1}' was not found. It will not be processed";
        internal const string ErrNoFile					= "[SqlServerTarget.SqlVersion]: The {0} folder has no sql files. It will not be processed";
		internal const string ErrBadSql                 = "[SqlServerTarget.SqlVersion]: Sql parse failed for file '{0}'. Check your Sql file and try again.";
		internal const string MsgTaskComplete           = "[SqlServerTarget.SqlVersion]: Task completed. {0} files were processed.";
		internal const string MsgFileProcessing         = "[SqlServerTarget.SqlVersion]: Processing file '{0}' with the '{1}' execution option...";
		internal const string MsgFileProcessed          = "[SqlServerTarget.SqlVersion]: Processed OK.";
		internal const string MsgParseError             = "[SqlServerTarget.SqlVersion]: Parse/NoExec error - build fails.";
		internal const string MsgParsing                = "[SqlServerTarget.SqlVersion]: Parsing sql...";
		internal const string MsgParsed                 = "[SqlServerTarget.SqlVersion]: Parse complete.";
		internal const string MsgTrialExecuting         = "[SqlServerTarget.SqlVersion]: Trial execution of sql...";
		internal const string MsgTrialExecuted          = "[SqlServerTarget.SqlVersion]: Trial execution complete.";
		internal const string MsgExecuting              = "[SqlServerTarget.SqlVersion]: Execution of sql folder '{0}'...";
		internal const string MsgExecuted               = "[SqlServerTarget.SqlVersion]: Execution of sql folder '{0}' complete.";
		internal const string MsgFileSkipped            = "[SqlServerTarget.SqlVersion]: Processing of sql file in a 'RunOnce' folder was skipped. '{0}' was already run on the target.";
		internal const string MsgFileSkippedSameMD5     = "[SqlServerTarget.SqlVersion]: Processing of sql file was skipped. '{0}' is up to date in the target.";
		internal const string MsgFolderSkipped          = "[SqlServerTarget.SqlVersion]: Processing of sql folder was cancelled because Process flag was set to false.";
		internal const string MsgDefaultExecSkipped     = "[SqlServerTarget.SqlVersion]: Execution of files against the target skipped because DefaultExec was set to false.";
		internal const string MsgCheckingControlSchema  = "[SqlServerTarget.SqlVersion]: Verifying control schema is ok in server '{0}' database '{1}'.";
		internal const string MsgSchemaNotFound         = "[SqlServerTarget.SqlVersion]: Control schema not found in server '{0}' database '{1}'.";
		internal const string MsgSchemaCreated          = "[SqlServerTarget.SqlVersion]: Control schema created on server '{0}' database '{1}'.";
		internal const string MsgSchemaFound            = "[SqlServerTarget.SqlVersion]: Control schema found in server '{0}' database '{1}'.";
		internal const string MsgOldSchemaFound         = "[SqlServerTarget.SqlVersion]: Control schema is old. Migrating to new version of control schema.";

		#endregion

		#region [     Constructors:     ]

		/// <summary>
		/// Parse and ExecDefault start true; every other bool property starts false.
		/// </summary>
		public SqlVersion() {
			ExecDefault = true;
			Parse = true;
		}

		#endregion

		#region [     Public properties:     ]

		internal const string TaskName = "SqlServerTarget.SqlVersion";
		/// <summary>
		/// These are matched exactly and case-sensitively against each FolderSpec item's
		/// ProcessOption metadata: RunOnce selects RunOnceManager and RunAlways selects
		/// FolderManager.
		/// </summary>
		internal const string ProcessTypeAlways = "RunAlways";
		internal const string ProcessTypeOnce = "RunOnce";
		/// <summary>
		/// When null or empty, CopyAppliedChanges returns at once and nothing is archived.
		/// </summary>
		public string AppliedScriptsFolder { get; set; }

		/// <summary>
		/// The base path to look for sql folders.
		/// </summary>
		[Required]
		public string BasePath {
			get { return _basePath; }
			set { _basePath = value; }
		}

		/// <summary>
		/// Folders to process, each with ProcessOption and RetryMissingObjects metadata.
		/// </summary>
		[Required]
		public ITaskItem[] FolderSpec { get; set; }

		/// <summary>
		/// Connection string to the target database. An Application Name is appended when missing.
		/// </summary>
		[Required]
		public string ConnectionString {
			get { return _connectionString; }
			set {
				var s = value;
				// The check is case-sensitive. For example, "Server=a;Database=b" becomes
				// "Server=a;Database=b;Application Name=SqlVersion MSBuild Task", while a string
				// that already contains Application Name is kept as is. A null value throws at
				// Contains.
				if (s.Contains("Application Name") == false) {
					if (s.EndsWith(";") == false) {
						s += ";";
					}
					s += "Application Name=SqlVersion MSBuild Task";
				}
				_connectionString = s;
				// Copies the same string into DataAccess, which the task's queries go through.
				DataAccess.ConnectionString = s;
			}
		}

		/// <summary>
		/// Set this if you want to reset the file changes on the target destination
		/// </summary>
		public bool ResetAppliedScripts { get; set; }

		public bool NoExec { get; set; }
		public bool ShowAllParseErrors { get; set; }
		public bool Parse { get; set; }

		/// <summary>
		/// When true, task will execute folders that use the default execution Option.
		/// This can be overridden on a per folder basis.
		/// </summary>
		public bool ExecDefault { get; set; }

		/// <summary>
		/// When true, Execute rebuilds the change-control rows instead of running scripts, and then
		/// returns true.
		/// </summary>
		public bool RefreshMeta { get; set; }
		/// <summary>
		/// ".7z" is appended to this path for the compressed script; when it is null the rows are
		/// rewritten directly in the target instead.
		/// </summary>
		public string RefreshMetaFile { get; set; }

		/// <summary>
		/// Non-null only during a RefreshMeta run with RefreshMetaFile set; while it is non-null,
		/// InsertControlData appends SQL here instead of executing it.
		/// </summary>
		private StringBuilder RefreshMetaFileBuffer { get; set; }

		/// <summary>
		/// Use one transaction to build everything.
		/// </summary>
		public bool Transactional { get; set; }
		/// <summary>
		/// How verbose should the logging inside the task be?
		/// 1 = Low (less output, faster). 2 = normal (all info messages). 3 = diagnostic verbose (lot's of noise).
		/// Default is 1.
		/// </summary>
		public int LogLevel {
			get { return _logLevel; }
			set {
				// Rejects anything outside 1..3, such as 0 or 4.
				if (value < 1 || value > 3) {
					throw new InvalidOperationException("Log level must be between 1 and 3.");
				}
				_logLevel = value;
			}
		}

		internal Logger Logger {
			// Built with the level in force at first access, so setting LogLevel later does not
			// change an existing Logger.
			get { return (_logger) ?? (_logger = new Logger(_logLevel, Log)); }
		}

		public bool UpdateMeta { get; set; }
		[Required]
		public string VersionStamp { get; set; }

		public string TargetDatabase {
			// A connection string without a Database name yields an empty string, because
			// ParseNameValueString adds missing names with an empty value.
			get { return ConnectionStringHash["Database"]; }
		}

		public string TargetServer {
			get { return ConnectionStringHash["Server"]; }
		}


		internal Collection<FolderManager> FolderManagers {
			get { return _folderManagers; }
		}

		internal Dictionary<string, FolderProcessOption> FolderProcessMatrix {
			get { return _folderProcessMatrix; }
		}

		internal Dictionary<string, bool> FileChangedCache {
			get { return _fileChangedCache; }
		}

		private Dictionary<string, string> ConnectionStringHash {
			get {
				// Parsed on first use and then cached. Only the names Server and Database are
				// extracted, matched case-insensitively, so synonyms such as Data Source give
				// empty values.
				return _connectionStringDict ??
				       (_connectionStringDict = Strings.ParseNameValueString(
				       	';',
				       	ConnectionString,
				       	new[] {"Server", "Database"}));
			}
		}
		#endregion

		public override bool Execute() {
			//inspect message and split into name and processtype
			ParseFolderSpec();
			foreach (var kvp in FolderProcessMatrix) {
				var opt = kvp.Value;
				// Activator picks a constructor taking (SqlVersion, string, bool, int), so both
				// manager types must accept those four arguments in that order.
				var fm = (FolderManager)Activator.CreateInstance(
				             opt.Processor,
							new object[] {this, kvp.Key, opt.Process, opt.MissingObjectRetries});
				FolderManagers.Add(fm);
			}

			// Runs before validation and execution so that the control table and its Version
			// column exist first; any error is logged and rethrown, which ends the task.
			CheckForSchema();
			//have to clear out the metadata manager in case multiple folders are being processed
			MetadataManager.ClearInstance();
			var retVal = Validate();

			// The refresh runs whatever validation returned and always reports success.
			if (RefreshMeta) {
				DoRefreshMeta();
				return true;
			}

			// Reached with an empty map when FolderSpec is empty, since ParseFolderSpec then only
			// logs an error.
			if (FolderProcessMatrix.Count == 0) {
				Logger.LogWarning((int) LogLevels.Low, "Nothing to process.");
				return retVal;
			}

			if (retVal) {
                // With folders Setup then Changes, the message reads "Folder Sequence:  1-Setup
                // 2-Changes", with two spaces after the colon.
                var n = 1;
				var message = "Folder Sequence: ";
				foreach (FolderManager fm in FolderManagers) {
					message = message + " " + n + "-" + fm.FolderName;
					n++;
				}
				Logger.LogMessage((int)LogLevels.Normal, message);

				// Schema setup and validation have already run; only script execution is skipped,
				// and the validation result is returned.
				if (ExecDefault == false) {
					Logger.LogMessage((int)LogLevels.Normal, MsgDefaultExecSkipped);
					return retVal;
				}

				var filesRun = new List<string>();
				// With Transactional set, one transaction spans every folder; otherwise null is
				// passed to each folder manager.
				IDbTransaction trx = (Transactional ? DataAccess.BeginTransaction() : null);
				foreach (var fm in FolderManagers) {
					// A folder whose ShouldProcess is false is skipped without affecting the
					// result.
					if (fm.ShouldProcess == false) {
						Logger.LogMessage((int) LogLevels.Normal, MsgFolderSkipped);
						continue;
					}
					Logger.LogMessage((int) LogLevels.Normal, MsgExecuting, fm.FolderName);
					// The first failing folder rolls back the shared transaction, if there is one,
					// and ends the loop, so later folders do not run and nothing is committed,
					// copied or reported.
					if (fm.Process(ExecutionTypes.Default, trx) == false) {
						if (trx != null) {
							trx.Rollback();
						}
						retVal = false;
						break;
					}

					Logger.LogMessage((int) LogLevels.Normal, MsgExecuted, fm.FolderName);
					// Only folders that completed add their scripts, and this list drives both the
					// archive copy and the summary.
					filesRun.AddRange(fm.ScriptsRun);
				}

				if (retVal) {
					if (trx != null) {
						trx.Commit();
					}
					// A copy failure is logged only as a warning, so it never changes retVal.
					CopyAppliedChanges(filesRun);
					var s = new System.Text.StringBuilder();
					foreach(string f in filesRun) {
						s.AppendFormat("Processed \"{0}\"\n", f);
					}
					Logger.LogMessage((int)LogLevels.Low, s.ToString());
					Logger.LogMessage((int)LogLevels.Low, MsgTaskComplete, filesRun.Count.ToString());
				}
			}
			return retVal;
		}

		private void DoRefreshMeta() {
			//This portion of the code generates meta data operations to be applied
			//by the user to a destination database
			if (RefreshMetaFile != null) {
				// The buffered script creates the control table only if it is absent and then
				// empties it, so applying the script elsewhere leaves just the rows appended
				// afterwards.
				RefreshMetaFileBuffer = new StringBuilder();
				RefreshMetaFileBuffer.AppendLine("if not exists (select 1 from sys.objects where name='__SqlVersion_ChangeControl' and type ='U')");
				RefreshMetaFileBuffer.AppendLine("begin");
				RefreshMetaFileBuffer.AppendLine(CreateControlSchema);
				RefreshMetaFileBuffer.AppendLine(UpdateControlSchema);
				RefreshMetaFileBuffer.AppendLine("end");
				 RefreshMetaFileBuffer.AppendLine("truncate table __SqlVersion_ChangeControl");
			}
			else {
				// Without a file, every control row in the target is deleted at once, outside any
				// transaction, before the folders are processed in RefreshMeta mode.
				DataAccess.ExecuteBatch("delete __SqlVersion_ChangeControl", ExecutionTypes.Default, null);
			}

			foreach (var fm in FolderManagers) {
				if (fm.ShouldProcess == false) {
					continue;
				}
				Logger.LogMessage((int)LogLevels.Normal, MsgExecuting, fm.FolderName);
				// The result of Process is not checked, so one failing folder does not stop the
				// remaining folders from being refreshed.
				fm.Process(ExecutionTypes.RefreshMeta, null);
			}

			// The buffer is encoded as ASCII, so any non-ASCII character becomes '?' before
			// compression into RefreshMetaFile plus ".7z".
			if (RefreshMetaFileBuffer != null) {
				// Create truncates any earlier archive before writing.
				using (var fs = new FileStream(RefreshMetaFile + ".7z", FileMode.Create))
					SevenZipCompressor.CompressStream(
						new MemoryStream(
							System.Text.Encoding.ASCII.GetBytes(RefreshMetaFileBuffer.ToString())), fs, null, null);
			}

		}

		private bool ExecuteFolder(FolderManager fm, IDbTransaction trx) {
			var retVal = true;
			if (fm.Process(ExecutionTypes.Default, trx) == false) {
				if (trx != null) {
					trx.Rollback();
				}
				retVal = false;
			}
			return retVal;
		}


		private void CopyAppliedChanges(List<string> files) {
			if (string.IsNullOrEmpty(AppliedScriptsFolder))
				return;//feature not enabled

			try {
				var fileCounterPath = Path.Combine(AppliedScriptsFolder, "_filecounter");
				Logger.LogMessage((int)LogLevels.Normal, "[SqlServerTarget.SqlVersion]: Copying applied change files to {0} ...", AppliedScriptsFolder);

				// A freshly created folder gets a counter file holding 0.
				if (Directory.Exists(AppliedScriptsFolder) == false) {
					Directory.CreateDirectory(AppliedScriptsFolder);
					// Start with a count of zero.
					UpdateFileCounter(fileCounterPath, 0);
					Logger.LogMessage((int)LogLevels.Normal, "[SqlServerTarget.SqlVersion]: Copy destination created.");
				}
				else if (ResetAppliedScripts) {
					//support for running destination resets so folks can run builds against empty databases
					var fileList = Directory.GetFiles(AppliedScriptsFolder);
					foreach (var file in fileList) {
						File.Delete(file);
					}
				}

				// This check comes after the reset, so a run with no scripts still clears the
				// folder.
				if (files.Count == 0) {
					Logger.LogMessage((int)LogLevels.Normal, "[SqlServerTarget.SqlVersion]: Copy complete - no files to copy.");
					return;
				}

				var count = GetFileCount(fileCounterPath);

				foreach (var f in files) {
					// Sources resolve against BasePath, and each copy takes the next number: a
					// counter of 4 and Changes\a.sql gives 5.a.sql. File.Copy throws if that name
					// already exists, and the catch below turns this into a warning.
					File.Copy(System.IO.Path.Combine(BasePath, f), System.IO.Path.Combine(AppliedScriptsFolder, (++count) + "." + System.IO.Path.GetFileName(f)));
					// The counter is saved after every copy, so an exception midway leaves it at
					// the last file actually copied.
					UpdateFileCounter(fileCounterPath, count);
				}
				Logger.LogMessage((int)LogLevels.Normal, "[SqlServerTarget.SqlVersion]: Copy complete.");
			}
			catch (Exception e) {
				// Any IO or parse error here becomes a warning and leaves the build result as it
				// was.
				Logger.LogWarningFromException(e);
			}
		}

		private void UpdateFileCounter(string path, int count) {
			// Opening with append set to false overwrites the file, leaving only the number as
			// text.
			using (var sw = new StreamWriter(path, false)) {
				sw.Write(count);
			}
		}

		private int GetFileCount(string path) {
			if (File.Exists(path) == false) {
				return 0;
			}
			string s = string.Empty;
			// The false argument turns off byte-order-mark detection.
			using (var sr = new StreamReader(path, false)) {
				s = sr.ReadToEnd();
			}
			// Empty or non-numeric content makes Int32.Parse throw, and CopyAppliedChanges reports
			// that as a warning.
			return Int32.Parse(s);
		}
		/// <summary>
		/// Returns the version previously installed into the targeted db, or empty if none.
		/// </summary>
		public static string GetCurrentVersion(string connectionString) {
			//this method does not require initialization of the SqlChange object:
			//it can be called by a caller outside of this task (eg. a unit test).
			if (string.IsNullOrEmpty(connectionString) == false) {
				// This sets the shared DataAccess connection string for all later calls, not only
				// this query; a null or empty argument keeps the current one.
				Brinofen.MSBuild.Data.DataAccess.ConnectionString = connectionString;
			}

		    // Reads Version from the row with the highest Id, meaning the script that was recorded
		    // last.
		    var sql = string.Format("select Version from __SqlVersion_ChangeControl where Id =  (select max(id) from __SqlVersion_ChangeControl)");
		    var currentVersion = (string) Brinofen.MSBuild.Data.DataAccess.ExcecuteCommandScalar(sql);

		    return currentVersion;
		}

		/// <summary>
		/// Returns true if the version specified is currently installed.
		/// </summary>
		public static bool IsVersionInstalled(string versionStamp, string databaseName, string connectionString) {
			if (versionStamp == "0.0.0.0")
				return false;

			//this method does not require initialization of the SqlChange object:
			//it can be called by a caller outside of this task (eg. a unit test).
			if (String.IsNullOrEmpty(connectionString) == false) {
				Brinofen.MSBuild.Data.DataAccess.ConnectionString = connectionString;
			}

			var dbSchemaVersion = GetSchemaVersion(databaseName);

			//test to see if the table exists (during task execution, we will pre-create if needed).
			var sql = string.Format("if exists (select top 1 1 from __SqlVersion_ChangeControl where Version='{0}') select 1 else select 0;", SqlEscape(versionStamp));
			// Schema 2 keeps the default query against the target's table. Schema 1 looks the
			// version up as a ScriptName in the old master table, filtered by database. Schema -1
			// means no control table exists, so nothing can be installed.
			switch (dbSchemaVersion) {
				//old version - the change log was in master db.
				case 1:
					sql = string.Format("if exists (select 1 from master..SqlVersion_ChangeControl where DatabaseName='{0}' and ScriptName='{1}') select 1 else select 0;", SqlEscape(databaseName), SqlEscape(versionStamp));
					break;
				//schema not installed:
				case -1:
					return false;
			}

			// The scalar is cast straight to int, matching the select 1 / select 0 that each query
			// returns.
			var versionInstalled = ((int)Brinofen.MSBuild.Data.DataAccess.ExcecuteCommandScalar(sql) != 0);

			return versionInstalled;
		}

		internal void InsertControlData(string scriptName, string md5, Guid batchId, DateTime runDate, IDbTransaction trx) {
			string sql = GetControlDataSql(scriptName, md5, batchId, runDate);
			// During a RefreshMeta run that has a file, rows go into the script buffer instead of
			// the database.
			if (RefreshMetaFileBuffer != null) {
				RefreshMetaFileBuffer.AppendLine(sql);
			}
			else {
				Brinofen.MSBuild.Data.DataAccess.ExecuteCommandNonQuery(sql, trx);
			}
		}

		/// <summary>
		/// Fills SchemaInsertTemplate in column order ScriptName, MD5, BatchId, RunDate, Version; a
		/// null value such as a null md5 becomes the empty literal ''.
		/// </summary>
		internal string GetControlDataSql(string scriptName, string md5, Guid batchId, DateTime runDate) {
			// Values are escaped by doubling single quotes. The date is written in a month-name
			// format using the invariant culture.
			var sql = string.Format(SchemaInsertTemplate, SqlEscape(scriptName), SqlEscape(md5), batchId.ToString(), runDate.ToString("yyyy MMM dd HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture), SqlEscape(VersionStamp));
			return sql;
		}

		private static string SqlEscape(string value) {
			// Doubles each single quote, so O'Neil.sql becomes O''Neil.sql; null is passed through
			// unchanged.
			return value == null ? null : value.Replace("'", "''");
		}

		internal Guid BatchId {
			get { return _batchId; }
		}

		/// <summary>
		/// In SchemaCheckTemplate, {0} is a database name and {1} an object name; the query returns
		/// 1 when the object exists and 0 otherwise.
		/// </summary>
		internal const string SchemaCheckTemplate = "if exists (select 1 from {0}..sysobjects where name='{1}') select 1 else select 0";
		internal const string SchemaInsertTemplate = "insert into [__SqlVersion_ChangeControl]([ScriptName],[MD5],[BatchId],[RunDate],[Version])values('{0}','{1}','{2}','{3}','{4}');";
		internal const string SchemaSelectTemplate = "select 1 from [__SqlVersion_ChangeControl] where [ScriptName] = '{0}'";
		internal const string MD5SelectTemplate = "select top 1 [MD5] from [__SqlVersion_ChangeControl] where [ScriptName] = '{0}' order by Id desc";
		/// <summary>
		/// Creates the table without a Version column, so UpdateControlSchema must run after it to
		/// add one.
		/// </summary>
		internal const string CreateControlSchema = "CREATE TABLE [dbo].[__SqlVersion_ChangeControl](" +
			 "  [Id] [bigint] IDENTITY(1,1) PRIMARY KEY NONCLUSTERED NOT NULL," +
			 "  [ScriptName] [varchar](250) NOT NULL," +
			 "  [MD5] [varchar](32) NOT NULL," +
			 "  [BatchId] [uniqueidentifier] NOT NULL," +
			 "  [RunDate] [datetime] NOT NULL" +
			 "); " +
			 "CREATE NONCLUSTERED INDEX IX___SqlVersion_ChangeControl ON dbo.__SqlVersion_ChangeControl (ScriptName); ";
		/// <summary>
		/// Adds Version and its index only when INFORMATION_SCHEMA shows the column is missing, so
		/// it can run on every task start without error.
		/// </summary>
		internal const string UpdateControlSchema = "if not exists (select * from INFORMATION_SCHEMA.COLUMNS where table_name = '__SqlVersion_ChangeControl' and column_name = 'Version') " +
				" begin " +
				"\talter table __SqlVersion_ChangeControl " +
				" \tadd [Version] varchar(100) null" +
				" \tcreate nonclustered index IX__SqlVersionChangeControl on dbo.__SqlVersion_ChangeControl ([Version])" +
				" end";
		/// <summary>
		/// Copies the target database's rows out of the old master table and deletes them there
		/// inside one transaction. {0} is the database name in both statements, and the copied rows
		/// get no Version value.
		/// </summary>
		internal const string MigrateToNewSchemaTemplate = " begin tran " +
														   " insert __SqlVersion_ChangeControl (ScriptName, MD5, BatchId, RunDate) " +
														   " select ScriptName, MD5, BatchId, RunDate from master..SqlVersion_ChangeControl " +
														   " where databasename='{0}' order by id; " +
														   " delete master..SqlVersion_ChangeControl where databasename='{0}';commit tran;";


		/// <summary>
		/// Returns -1 when neither table exists, 1 when only the old master table exists, and 2
		/// when the current table exists in targetDatabase. The second check runs last, so 2 wins
		/// when both tables exist.
		/// </summary>
		private static short GetSchemaVersion(string targetDatabase) {
			short retval = (short)-1;
			//check for old schema:
			if ((int)Brinofen.MSBuild.Data.DataAccess.ExcecuteCommandScalar(string.Format(SchemaCheckTemplate, MasterDbName, "SqlVersion_ChangeControl")) == 1)
				retval = 1;
			//added to look for the control schema: if exists, set the bit
			//this is current version.
			if ((int)Brinofen.MSBuild.Data.DataAccess.ExcecuteCommandScalar(string.Format(SchemaCheckTemplate, targetDatabase, SchemaName)) == 1)
				retval = 2;

			return retval;
		}

		private void CheckForSchema() {
			//verify that control schema is installed on destination server
			try {
				var dbSchemaVersion = GetSchemaVersion(TargetDatabase);

				//this upgrades the existing schema as needed
				switch (dbSchemaVersion) {
					case 2:
						Brinofen.MSBuild.Data.DataAccess.ExecuteCommandNonQuery(UpdateControlSchema);
						Logger.LogMessage(3, MsgSchemaFound, ConnectionStringHash["Server"], TargetDatabase);
						break;
						//old version - need to migrate to the new version:
					case 1:
						Logger.LogMessage((int)LogLevels.Low, MsgOldSchemaFound, ConnectionStringHash["Server"], MasterDbName);
						// The order is create, then move the old rows in, then add the Version
						// column, which leaves migrated rows with a null Version.
						Brinofen.MSBuild.Data.DataAccess.ExecuteCommandNonQuery(CreateControlSchema);
						Brinofen.MSBuild.Data.DataAccess.ExecuteCommandNonQuery(string.Format(MigrateToNewSchemaTemplate, SqlEscape(TargetDatabase)));
						Brinofen.MSBuild.Data.DataAccess.ExecuteCommandNonQuery(UpdateControlSchema);
						Logger.LogMessage((int)LogLevels.Low, MsgSchemaCreated, ConnectionStringHash["Server"], TargetDatabase);
						break;
					//which is none, it doesn't exist
					case -1:
						Logger.LogMessage((int)LogLevels.Normal, MsgSchemaNotFound, ConnectionStringHash["Server"], MasterDbName);
						Brinofen.MSBuild.Data.DataAccess.ExecuteCommandNonQuery(CreateControlSchema);
						Brinofen.MSBuild.Data.DataAccess.ExecuteCommandNonQuery(UpdateControlSchema);
						Logger.LogMessage((int)LogLevels.Low, MsgSchemaCreated, ConnectionStringHash["Server"], TargetDatabase);
						break;
				}
			}
			catch (Exception e) {
				Logger.LogErrorFromException(e);
				// Rethrown after logging so the task stops before validating or running anything.
				throw;
			}
		}

		private void ParseFolderSpec() {
			//MSBuild will not invoke this code if the FolderSpec is missing, because it's a required parameter.
			if (FolderSpec.Length == 0) {
				Logger.LogError("[SqlServerTarget.SqlVersion]: No folders to process");
				return;
			}
			//extract the folder name and process option from each item
			foreach (var f in FolderSpec) {
				string fileSpec = f.ItemSpec;
				if (string.IsNullOrEmpty(fileSpec)) {
					throw new InvalidOperationException("FolderSpec incomplete - add \"Include\" attribute with value set to folder name to process.");
				}
				var s = f.GetMetadata("ProcessOption");
				int missingObjectCount;
				// A missing or non-numeric RetryMissingObjects leaves the count at 0, since
				// TryParse sets its out value to 0 on failure.
				int.TryParse(f.GetMetadata("RetryMissingObjects"), out missingObjectCount);
				// Missing ProcessOption metadata comes back as an empty string, which falls to
				// default and throws.
				switch (s) {
					case ProcessTypeOnce:
						FolderProcessMatrix.Add(fileSpec, new FolderProcessOption(true, typeof(RunOnceManager), missingObjectCount));
						break;
					case ProcessTypeAlways:
						FolderProcessMatrix.Add(fileSpec, new FolderProcessOption(true, typeof(FolderManager), missingObjectCount));
						break;
					default:
						throw new InvalidOperationException("Process type is invalid: " + s);
				}
			}
		}

		private bool Validate() {
			var retVal = true;

			// A missing BasePath is reported, but folder validation still runs.
			if (Directory.Exists(_basePath) == false) {
				Logger.LogError(ErrNoDirectory, "BasePath", _basePath);
				retVal = false;
			}

			foreach (var fm in FolderManagers) {
				fm.Validate();
				// After the first parse failure the loop stops, unless ShowAllParseErrors asks for
				// every folder's errors.
				if (fm.ParseFailed) {
					retVal = false;
					if (ShowAllParseErrors == false) {
						break;
					}
				}
			}

			return retVal;
		}
	}
}
