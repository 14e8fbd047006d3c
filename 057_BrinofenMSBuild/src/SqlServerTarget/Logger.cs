/*
 * Wraps MSBuild's TaskLoggingHelper with a level filter: warnings and messages pass only when
 * their priority is at or below the level given at construction. Errors and exception logs always
 * pass. E.g. with level 2, priority 1 and 2 messages appear and priority 3 ones are dropped.
 */
using System;
using Microsoft.Build.Utilities;
namespace Brinofen.MSBuild.SqlServerTarget
{
    internal class Logger
    {
        private TaskLoggingHelper _logImpl;
        private int _logLevel;
        /// <summary>
        /// A level below 1 suppresses every warning and message at the priorities 1 to 3 used by
        /// FolderManager.
        /// </summary>
        public Logger(int logLevel
            , TaskLoggingHelper logImpl)
        {
            this._logImpl = logImpl;
            this._logLevel = logLevel;
        }
        public void LogWarning(int priority, string format, params string[] args)
        {
            if (_logLevel >= priority)
            {
                _logImpl.LogWarning(format, args);
            }
        }
        public void LogMessage(int priority, string format, params string[] args)
        {
            if (_logLevel >= priority)
            {
                _logImpl.LogMessage(format, args);
            }
        }
        public void LogWarningFromException(Exception ex)
        {
            _logImpl.LogWarningFromException(ex);
        }
        public void LogError(string format, params string[] args)
        {
            _logImpl.LogError(format, args);
        }
        public void LogErrorFromException(Exception ex)
        {
            _logImpl.LogErrorFromException(ex);
        }
    }
}
