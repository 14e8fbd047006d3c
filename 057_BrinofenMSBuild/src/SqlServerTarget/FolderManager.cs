/*
 * Runs the sql scripts of one folder under the SqlVersion task's BasePath against the task's
 * target. Validate first turns processing off for a missing or empty folder, then may run
 * parse-only and no-exec passes. Process runs the files in sorted order, each through the
 * single-file Process: it skips content already in the metadata snapshot, raises FileProcessing so
 * a subclass or subscriber can skip or stop, executes the batch and writes a control row. Files
 * failing with SQL error 208 are queued and retried in extra passes up to a limit. Logging, flags,
 * batch id and the changed-file cache all come from the task.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using Brinofen.MSBuild.Data;
using System.Data;
using System.Data.SqlClient;
namespace Brinofen.MSBuild.SqlServerTarget
{
    /// <summary>
    /// Handlers receive the file path in args and may set FileProcessOption to skip that file or
    /// stop the folder.
    /// </summary>
    internal delegate void ProcessingFileDelegate(object sender, ProcessingFileEventArgs args);
    internal class FolderManager
    {
        #region Fields
        /// <summary>
        /// Search pattern passed to Directory.GetFiles; by default only .sql files are picked up.
        /// </summary>
        private string _fileSpec = "*.sql";
        private bool _shouldProcess;
        private List<string> _scriptsRun;
        private SqlVersion _sqlVersionTask;
        /// <summary>
        /// Files that failed with a missing-object error and wait for another pass; an entry is
        /// removed once that file succeeds.
        /// </summary>
        private List<string> _filesWithMissingDependencyForRetry;
        /// <summary>
        /// Upper bound on extra passes; zero disables queuing, so a missing-object error then fails
        /// like any other error.
        /// </summary>
        private int _missingObjectRetryAttempts = 0;
        #endregion
        #region Events
        internal event ProcessingFileDelegate FileProcessing;
        #endregion
        #region Properties
        /// <summary>
        /// Number of extra passes already made; it only grows, and is compared with the limit both
        /// when queuing a file and when deciding on another pass.
        /// </summary>
        public int MissingObjectRetryCount { get; set; }
        protected SqlVersion TaskRef { get { return this._sqlVersionTask; } }
        public string FileSpec
        {
            get
            {
                return this._fileSpec;
            }
            set
            {
                this._fileSpec = value;
            }
        }
        #endregion
        #region Ctors
        public FolderManager(SqlVersion sqlVersionTask, string folderName, bool shouldProcess, int missingObjectRetryAttempts)
        {
            // Must be assigned before FolderPath, since TaskRef reads this field and BasePath
            // comes from it.
            this._sqlVersionTask = sqlVersionTask;
            this.FolderName = folderName;
            this.FolderPath = Path.Combine(this.TaskRef.BasePath, folderName);
            this._shouldProcess = shouldProcess;
            this._missingObjectRetryAttempts = missingObjectRetryAttempts;
        }
        #endregion
        #region Methods
        public Logger Logger
        {
            get
            {
                return TaskRef.Logger;
            }
        }
        public string FolderPath { get; set; }
        public bool ParseFailed { get; set; }
        public bool ShouldProcess
        {
            get
            {
                return this._shouldProcess;
            }
            set
            {
                this._shouldProcess = value;
            }
        }
        public string FolderName { get; set; }  
        /// <summary>
        /// Entries are FolderName joined with the file name, the same form used as ScriptName in
        /// the control table queries.
        /// </summary>
        public List<string> ScriptsRun
        {
            get
            {
                if (this._scriptsRun == null)
                {
                    this._scriptsRun = new List<string>();
                }
                return this._scriptsRun;
            }
        }
        public List<string> MissingDependencyFileList
        {
            get
            {
                if (this._filesWithMissingDependencyForRetry == null)
                {
                    this._filesWithMissingDependencyForRetry = new List<string>();
                }
                return this._filesWithMissingDependencyForRetry;
            }
        }
        public virtual bool Validate()
        {
            if (!System.IO.Directory.Exists(this.FolderPath))
            {
                this.Logger.LogWarning(1, "[SqlServerTarget.SqlVersion]: The {0} folder '{1}' was not found. It will not be processed", FolderName, FolderPath);
                this._shouldProcess = false;
            }
            else if (System.IO.Directory.GetFiles(this.FolderPath, this.FileSpec).Length == 0)
            {
                this.Logger.LogWarning(1, "[SqlServerTarget.SqlVersion]: The {0} folder has no sql files. It will not be processed", FolderName);
                this._shouldProcess = false;
            }
            // A missing folder, or one without matching files, only warns and turns processing
            // off; Validate(null) then returns true, so it does not fail the build.
            return this.Validate(null);
        }
        protected bool Validate(string file)
        {
            bool result = true;
            try
            {
                // When ShouldProcess is off, no check runs and result stays true; the no-exec pass
                // runs only if parsing, when enabled, succeeded. Any exception becomes false after
                // its errors are logged.
                if (this.ShouldProcess)
                {
                    if (TaskRef.Parse)
                    {
                        result = this.ValidateWithParse(file);
                    }
                    if (result && TaskRef.NoExec)
                    {
                        result = this.ValidateWithNoExec(file);
                    }
                }
            }
            catch (Exception ex)
            {
                result = false;
                this.LogException(ex, file);
            }
            return result;
        }
       
        protected bool ValidateWithParse(string file)
        {
            bool result = false;
            this.Logger.LogMessage(3, "[SqlServerTarget.SqlVersion]: Parsing sql...");
            // An empty file name means the whole folder, without a transaction; otherwise only
            // that one file is checked.
            if (String.IsNullOrEmpty(file))
            {
                result = this.Process(ExecutionTypes.ParseOnly);
            }
            else
            {
                result = this.Process(ExecutionTypes.ParseOnly, file, null);
            }
            if (!result)
            {
                this.Logger.LogMessage(3, "[SqlServerTarget.SqlVersion]: Parse/NoExec error - build fails.");
            }
            else
            {
                this.Logger.LogMessage(3, "[SqlServerTarget.SqlVersion]: Parse complete.");
            }
            return result;
        }
        /// <summary>
        /// Virtual so a subclass can replace the folder-wide trial run.
        /// </summary>
        protected virtual bool ValidateWithNoExec(string file)
        {
            bool result = false;
            this.Logger.LogMessage(3, "[SqlServerTarget.SqlVersion]: Trial execution of sql...");
            if (String.IsNullOrEmpty(file))
            {
                result = this.Process(ExecutionTypes.NoExec);
            }
            else
            {
                result = this.Process(ExecutionTypes.NoExec, file, null);
            }
            if (!result)
            {
                this.Logger.LogMessage(3, "[SqlServerTarget.SqlVersion]: Parse/NoExec error - build fails.");
            }
            else
            {
                this.Logger.LogMessage(3, "[SqlServerTarget.SqlVersion]: Trial execution complete.");
            }
            return result;
        }
        public virtual bool Process(ExecutionTypes execType)
        {
            return Process(execType, null);
        }
        public virtual bool Process(ExecutionTypes execType, IDbTransaction trx)
        {
            bool result = true;
            if (!this.ShouldProcess)
            {
                return result;
            }
            string[] files = Directory.GetFiles(this.FolderPath, this.FileSpec);
            // Sorting makes file names decide the run order, e.g. 010_tables.sql runs before
            // 020_views.sql.
            Array.Sort(files);
            result = this.Process(execType, trx, files);
            // Each extra pass retries only the queued files, and only while the previous pass
            // succeeded. E.g. with a limit of 2, a file that fails with error 208 every time is
            // queued in the first pass and retried at counts 0 and 1. It is still queued once the
            // count reaches 2.
            while (result && this.ShouldReprocess(execType))
            {
                result = this.Process(execType, trx, this.MissingDependencyFileList.ToArray());
                this.MissingObjectRetryCount++;
            }
            // Anything left in the queue fails the folder even if the last pass reported success,
            // and each leftover file is logged.
            if (this.MissingDependencyFileList.Count > 0)
            {
                result = false;
                this.Logger.LogError("[SqlServerTarget.SqlVersion]: There are still {0} file(s) that cannot be processed due to missing dependencies. Try increasing value of RetryMissingObjects.", this.MissingDependencyFileList.Count.ToString());
                foreach (string f in this.MissingDependencyFileList)
                {
                    this.Logger.LogError("[SqlServerTarget.SqlVersion]:      Missing File {0} ", f);
                }
            }
            return result;
        }
        /// <summary>
        /// For retry passes the list is a copy made by ToArray, so removing succeeded files from
        /// the queue does not disturb this loop.
        /// </summary>
        private bool Process(ExecutionTypes execType, IDbTransaction trx, IList files)
        {
            bool ok = true;
            string lastFile = string.Empty;
            foreach (string file in files)
            {
                lastFile = file;
                try
                {
                    ok = this.Process(execType, file, trx);
                    if (ok && this.MissingDependencyFileList.Contains(file))
                    {
                        this.MissingDependencyFileList.Remove(file);
                    }
                }
                catch (Exception ex)
                {
                    // A queued file leaves ok unchanged and does not stop the loop; any other
                    // exception sets ParseFailed, logs the errors and may end the pass.
                    if (this.ShouldRetryFile(ex, execType))
                    {
                        this.Logger.LogMessage(2, "[SqlServerTarget.SqlVersion]: File {0} processing failed due to missing object exception. It may have a dependancy on a file not yet processed.  File added to retry queue. {1} retry attempts left.", Path.GetFileName(file), (_missingObjectRetryAttempts - this.MissingObjectRetryCount).ToString());
                        if (!this.MissingDependencyFileList.Contains(file))
                        {
                            this.MissingDependencyFileList.Add(file);
                        }
                    }
                    else
                    {
                        ParseFailed = true;
                        this.LogException(ex, lastFile);
                        ok = false;
                        if (this.ShouldBreakProcessing(false, execType))
                        {
                            break;
                        }
                    }
                }
                // Also stops after a false result without an exception, such as StopProcessing
                // from the FileProcessing event.
                if (this.ShouldBreakProcessing(ok, execType))
                {
                    break;
                }
            }
            return ok;
        }
        /// <summary>
        /// Any failure stops the pass, except in parse-only mode with ShowAllParseErrors on, where
        /// the loop keeps going so that the parse errors of every file are logged.
        /// </summary>
        private bool ShouldBreakProcessing(bool ok, ExecutionTypes execType)
        {
            if (!ok && (!this.TaskRef.ShowAllParseErrors || execType != ExecutionTypes.ParseOnly))
            {
                return true;
            }
            return false;
        }
        /// <summary>
        /// Another pass is made only for Default execution, with files queued, retries enabled and
        /// passes left.
        /// </summary>
        private bool ShouldReprocess(ExecutionTypes execType)
        {
            return (
                execType == ExecutionTypes.Default 
                && this.MissingDependencyFileList.Count > 0 
                && this._missingObjectRetryAttempts > 0 
                && this.MissingObjectRetryCount < this._missingObjectRetryAttempts
                );
        }
        private bool ShouldRetryFile(Exception ex, ExecutionTypes execType)
        {
            return (
                execType == ExecutionTypes.Default 
                && this.IsMissingObjectException(ex) 
                && this._missingObjectRetryAttempts > 0 
                && this.MissingObjectRetryCount < this._missingObjectRetryAttempts
                );
        }
        /// <summary>
        /// True when any error in a SqlException has number 208; other exception types, including a
        /// SqlException wrapped as InnerException, never count.
        /// </summary>
        private bool IsMissingObjectException(Exception ex)
        {
            if (ex is SqlException)
            {
                SqlException sql = ((SqlException)ex);
                foreach (SqlError error in sql.Errors)
                {
                    if (error.Number == 208)
                    {
                        return true;
                    }
                }
            }
            return false;
        }
        /// <summary>
        /// Returns true for skipped files too; false comes only from StopProcessing, while read or
        /// execution errors propagate to the caller as exceptions.
        /// </summary>
        public virtual bool Process(ExecutionTypes execType, string file, IDbTransaction trx)
        {
            bool result = true;
            if (!this.ShouldProcess)
            {
                return result;
            }
            string sql = File.ReadAllText(file);
            // Unchanged content is skipped in every mode except RefreshMeta, which goes on so it
            // can write the control row without running the script.
            if (!HasFileChanged(file, sql) && execType != ExecutionTypes.RefreshMeta)
            {
                this.Logger.LogMessage(3, "[SqlServerTarget.SqlVersion]: Processing of sql file was skipped. '{0}' is up to date in the target.", Path.Combine(this.FolderName, Path.GetFileName(file)));
                return result;
            }
            // Only Default mode consults FileProcessing handlers; SkipFile returns true so later
            // files still run, and StopProcessing returns false so the caller's loop ends.
            if (execType == ExecutionTypes.Default)
            {
                ProcessingFileEventArgs args = new ProcessingFileEventArgs(file);
                this.OnFileProcessing(this, args);
                if (args.FileProcessOption == FileProcessOption.SkipFile)
                {
                    this.Logger.LogMessage(3, "[SqlServerTarget.SqlVersion]: Processing of sql file in a 'RunOnce' folder was skipped. '{0}' was already run on the target.", Path.Combine(this.FolderName, Path.GetFileName(file)));
                    return result;
                }
                if (args.FileProcessOption == FileProcessOption.StopProcessing)
                {
                    result = false;
                    return result;
                }
            }
            this.Logger.LogMessage(3, "[SqlServerTarget.SqlVersion]: Processing file '{0}' with the '{1}' execution option...", file, execType.ToString());
            // RefreshMeta never executes the sql; every other mode sends the whole file text to
            // ExecuteBatch along with the execution type.
            if (execType != ExecutionTypes.RefreshMeta)
            {
                DataAccess.ExecuteBatch(sql, execType, trx);
            }
            if (execType == ExecutionTypes.Default)
            {
                this.ScriptsRun.Add(Path.Combine(FolderName, Path.GetFileName(file)));
            }
            // Parse-only passes write no control row; NoExec, RefreshMeta and Default record the
            // relative name, content hash, batch id and time, passing trx along.
            if (execType != ExecutionTypes.ParseOnly)
            {
                TaskRef.InsertControlData(Path.Combine(this.FolderName, Path.GetFileName(file)), MD5Helper.GetMd5Hash(sql), BatchId, DateTime.Now, trx);
            }
            
            this.Logger.LogMessage(3, "[SqlServerTarget.SqlVersion]: Processed OK.");
            return result;
        }

        /// <summary>
        /// Only the content hash is checked against the snapshot, not the file name. The answer is
        /// cached in the task under the folder-relative name, so retry passes reuse the first
        /// answer without hashing again.
        /// </summary>
        private bool HasFileChanged(string fileName, string fileContents)
        {
            // cache file changed status for performance
            string processingFile = Path.Combine(FolderName, Path.GetFileName(fileName));
            if (TaskRef.FileChangedCache.ContainsKey(processingFile))
            {
                return TaskRef.FileChangedCache[processingFile];
            }

            bool shouldProcess = !MetadataManager.GetInstance().MetaSnapshot.Contains(MD5Helper.GetMd5Hash(fileContents));
            TaskRef.FileChangedCache[processingFile] = shouldProcess;
            return shouldProcess;
        }
        /// <summary>
        /// Logs each error of a SqlException found directly or one level down in InnerException
        /// separately; any other exception logs only its message.
        /// </summary>
        protected void LogException(Exception ex, string file)
        {
            SqlException sql = null;
            if (ex is SqlException)
            {
                sql = ((SqlException)ex);
            }
            else if (ex.InnerException is SqlException)
            {
                sql = ((SqlException)ex.InnerException);
            }
            if (sql != null)
            {
                foreach (SqlError error in sql.Errors)
                {
                    this.Logger.LogError("[SqlServerTarget.SqlVersion]: \"File:{0}\" Message: {1}", file, error.Message);
                }
            }
            else
            {
                this.Logger.LogError("[SqlServerTarget.SqlVersion]: \"File:{0}\" Message: {1}", file, ex.Message);
            }
        }
        protected Guid BatchId
        {
            get
            {
                return TaskRef.BatchId;
            }
        }
        protected string GetLastMD5ForScript(string databaseName, string scriptName)
        {
            // The newest control row for the script wins because of order by Id desc; single
            // quotes in the name are doubled to keep the sql literal intact. Returns null when the
            // query yields nothing.
            string sql = string.Format("select top 1 [MD5] from [__SqlVersion_ChangeControl] where [ScriptName] = '{0}' order by Id desc", Path.Combine(FolderName, Path.GetFileName(scriptName)).Replace("'", "''"));
            object nextScript = DataAccess.ExcecuteCommandScalar(sql);
            if (nextScript != null)
            {
                return nextScript.ToString();
            }
            return null;
        }
        protected bool ScriptWasRun(string databaseName, string scriptName)
        {
            bool result = false;
            string sql = string.Format("select 1 from [__SqlVersion_ChangeControl] where [ScriptName] = '{0}'", Path.Combine(FolderName, Path.GetFileName(scriptName)).Replace("'", "''"));
            object queryResult = DataAccess.ExcecuteCommandScalar(sql);
            if (queryResult != null)
            {
                // True only when the scalar comes back as the int 1, meaning a control row names
                // this script.
                result = (((int)queryResult) == 1);
            }
            return result;
        }
        /// <summary>
        /// Raises FileProcessing only when something is subscribed; virtual so a subclass can add
        /// its own rule around the event.
        /// </summary>
        protected virtual void OnFileProcessing(object sender, ProcessingFileEventArgs args)
        {
            if (this.FileProcessing != null)
            {
                this.FileProcessing(sender, args);
            }
        }
        #endregion
    }
}
