/*
 * Implements ILogger on top of the Enterprise Library static Logger. Every public method fills in
 * defaults and sends its call to LogMessage, which formats the text, builds one LogEntry and
 * writes it. The short overloads use EventId.Unspecified, LogPriority.High, an empty title and no
 * extra properties. Every ToTrace variant logs under LogCategory.Trace, including the overloads
 * that take a category argument. Integer priorities go through MapPriority, while LogPriority
 * arguments are passed on unchanged.
 */
using System.Diagnostics;
using StructureMap;
using Microsoft.Practices.EnterpriseLibrary.Logging;
using System;
using System.Collections.Generic;

namespace Brinofen.Common.Logging
{
    /// <summary>
    /// The StructureMap attribute registers this type under the plugin name "ILogger".
    /// </summary>
    [Pluggable("ILogger")]
    public class DefaultLogger : ILogger
    {
        /// <summary>
        /// Use this if you want to log any messages to Visual Studio Debug window.
        /// </summary>
        public bool LogToDebugger { get; set; }

        #region ILogger Members

        public void LogError(LogCategory category, EventId eventId, int priority, string title, IDictionary<string, object> extraProperties, string messageFormat, params object[] parameters)
        {
            // The integer priority is mapped through MapPriority, so a value such as 15 is logged
            // as Medium.
            LogMessage(category, eventId, MapPriority(priority), TraceEventType.Error, title, extraProperties, messageFormat, parameters);
        }

        public void LogError(LogCategory category, string messageFormat, params object[] parameters)
        {
            LogMessage(category, EventId.Unspecified, LogPriority.High, TraceEventType.Error, "", null, messageFormat, parameters);
        }

        public void LogWarning(LogCategory category, EventId eventId, int priority, string title, IDictionary<string, object> extraProperties, string messageFormat, params object[] parameters)
        {
            LogMessage(category, eventId, MapPriority(priority), TraceEventType.Warning, title, extraProperties, messageFormat, parameters);
        }

        public void LogWarning(LogCategory category, string messageFormat, params object[] parameters)
        {
            LogMessage(category, EventId.Unspecified, LogPriority.High, TraceEventType.Warning, "", null, messageFormat, parameters);
        }

        public void LogInformation(LogCategory category, EventId eventId, int priority, string title, IDictionary<string, object> extraProperties, string messageFormat, params object[] parameters)
        {
            LogMessage(category, eventId, MapPriority(priority), TraceEventType.Information, title, extraProperties, messageFormat, parameters);
        }

        public void LogInformation(LogCategory category, string messageFormat, params object[] parameters)
        {

            LogMessage(category, EventId.Unspecified, LogPriority.High, TraceEventType.Information, "", null, messageFormat, parameters);
        }

        public void LogInformationToTrace(LogCategory category, EventId eventId, LogPriority priority, string title, IDictionary<string, object> extraProperties, string messageFormat, params object[] parameters)
        {
            // The category argument is not forwarded, and LogCategory.Trace is used in its place.
            LogMessage(LogCategory.Trace, eventId, priority, TraceEventType.Information, title, extraProperties, messageFormat, parameters);
        }

        public void LogInformationToTrace(string messageFormat, params object[] parameters)
        {
            LogMessage(LogCategory.Trace, EventId.Unspecified, LogPriority.High, TraceEventType.Information, string.Empty, null, messageFormat, parameters);
        }

        public void LogInformationToTrace(LogPriority priority, string messageFormat, params object[] parameters)
        {
            LogMessage(LogCategory.Trace, EventId.Unspecified, priority, TraceEventType.Information, string.Empty, null, messageFormat, parameters);
        }

        public void LogWarningToTrace(LogCategory category, EventId eventId, LogPriority priority, string title, IDictionary<string, object> extraProperties, string messageFormat, params object[] parameters)
        {
            LogMessage(LogCategory.Trace, eventId, priority, TraceEventType.Warning, title, extraProperties, messageFormat, parameters);
        }

        public void LogWarningToTrace(LogPriority priority, string messageFormat, params object[] parameters)
        {
            LogMessage(LogCategory.Trace, EventId.Unspecified, priority, TraceEventType.Warning, string.Empty, null, messageFormat, parameters);
        }

        public void LogWarningToTrace(string messageFormat, params object[] parameters)
        {
            LogMessage(LogCategory.Trace, EventId.Unspecified, LogPriority.High, TraceEventType.Warning, string.Empty, null, messageFormat, parameters);
        }

        public void LogErrorToTrace(LogCategory category, EventId eventId, LogPriority priority, string title, IDictionary<string, object> extraProperties, string messageFormat, params object[] parameters)
        {
            LogMessage(LogCategory.Trace, eventId, priority, TraceEventType.Error, title, extraProperties, messageFormat, parameters);
        }

        public void LogErrorToTrace(LogPriority priority, string messageFormat, params object[] parameters)
        {
            LogMessage(LogCategory.Trace, EventId.Unspecified, priority, TraceEventType.Error, string.Empty, null, messageFormat, parameters);
        }

        public void LogErrorToTrace(string messageFormat, params object[] parameters)
        {
            LogMessage(LogCategory.Trace, EventId.Unspecified, LogPriority.High, TraceEventType.Error, string.Empty, null, messageFormat, parameters);
        }

        #endregion

        /// <summary>
        /// Each overload in this class ends here, and the method is virtual so that a subclass can
        /// change how entries are built or written.
        /// </summary>
        public virtual void LogMessage(LogCategory category, EventId eventId, LogPriority priority, TraceEventType severity, string title, IDictionary<string, object> extraProperties, string messageFormat, params object[] parameters)
        {
            string message;
            try
            {
                // A template with mismatched braces, or an index beyond the parameters, throws
                // here. The catch then logs the raw template text instead of letting the exception
                // escape from the logging call.
                message = string.Format(messageFormat, parameters);
            }
            catch (Exception)
            {
                message = messageFormat;
            }

            // Each entry gets a new ActivityId, so entries are not grouped by activity through
            // this field.
            LogEntry logEntry = new LogEntry
            {
                EventId = (int) eventId,
                Title = title,
                Message = message,
                Priority = (int) priority,
                Severity = severity,
                ActivityId = Guid.NewGuid(),
            };
                
            // Debug.WriteLine is marked Conditional("DEBUG"), so the echo only happens in builds
            // that define DEBUG.
            if (LogToDebugger)
            {
                Debug.WriteLine(message);
            }

            // The enum member name becomes the category string that Enterprise Library uses to
            // pick the configured listeners.
            logEntry.Categories.Add(category.ToString());

            if (extraProperties != null)
            {
                foreach (var propertyKey in extraProperties.Keys)
                {
                    // The keys come from one dictionary, so they are distinct among themselves.
                    logEntry.ExtendedProperties.Add(propertyKey, extraProperties[propertyKey]);
                }
            }

            Logger.Write(logEntry);
        }

        /// <summary>
        /// A priority outside the range 10 to 30 maps to High; one inside that range that is not 10, 20 or 30 maps to Medium.
        /// </summary>
        /// <param name="priorityToMap"></param>
        /// <returns></returns>
        private static LogPriority MapPriority(int priorityToMap)
        {
            // For example, 5 gives High, 20 is cast directly to LogPriority with value 20, and 25
            // gives Medium.
            if (priorityToMap < 10 || priorityToMap > 30)
                return LogPriority.High;

            if (priorityToMap == 10 || priorityToMap == 20 || priorityToMap == 30)
                return (LogPriority)priorityToMap;
            else
                return LogPriority.Medium;
        }
    }
}
