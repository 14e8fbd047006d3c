/*
 * Logging contract resolved through StructureMap. Each method pairs a message format with params
 * arguments. The short overloads take only a category or a priority; the long ones add an EventId,
 * priority, title and a dictionary of extra properties. The ToTrace methods take a LogPriority
 * where LogError, LogWarning and LogInformation take a plain int.
 */
using System.Collections.Generic;
using System.Diagnostics;
using StructureMap;

namespace Brinofen.Common.Logging
{
    /// <summary>
    /// Singleton scope makes the container give every consumer the same instance, so a value set on
    /// LogToDebugger is seen by all.
    /// </summary>
    [PluginFamily(Scope = InstanceScope.Singleton)]
    public interface ILogger
    {
        bool LogToDebugger { get; set; }
        void LogError(LogCategory logCategory, string messageFormat, params object[] parameters);
        void LogError(LogCategory category, EventId eventId, int priority, string title, IDictionary<string, object> extraProperties, string messageFormat, params object[] parameters);
        void LogWarning(LogCategory category, EventId eventId, int priority, string title, IDictionary<string, object> extraProperties, string messageFormat,params object[] parameters);
        void LogWarning(LogCategory category, string messageFormat, params object[] parameters);
        void LogInformation(LogCategory logCategory, string messageFormat, params object[] parameters);
        void LogInformation(LogCategory category, EventId eventId, int priority, string title, IDictionary<string, object> extraProperties, string messageFormat, params object[] parameters);

        /// <summary>
        /// LogPriority values are Low 10, Medium 20 and High 30.
        /// </summary>
        void LogInformationToTrace(LogCategory category, EventId eventId, LogPriority priority, string title, IDictionary<string, object> extraProperties, string messageFormat, params object[] parameters);
        void LogInformationToTrace(string messageFormat, params object[] parameters);
        void LogInformationToTrace(LogPriority priority,string messageFormat, params object[] parameters);

        void LogWarningToTrace(LogCategory category, EventId eventId, LogPriority priority, string title, IDictionary<string, object> extraProperties, string messageFormat, params object[] parameters);
        void LogWarningToTrace(LogPriority priority,string messageFormat, params object[] parameters);
        void LogWarningToTrace(string messageFormat, params object[] parameters);

        void LogErrorToTrace(LogCategory category, EventId eventId, LogPriority priority, string title, IDictionary<string, object> extraProperties, string messageFormat, params object[] parameters);
        void LogErrorToTrace(LogPriority priority, string messageFormat, params object[] parameters);
        void LogErrorToTrace(string messageFormat, params object[] parameters);

        /// <summary>
        /// The only member that takes a TraceEventType, so the caller picks the severity instead of
        /// it coming from the method name.
        /// </summary>
        void LogMessage(LogCategory category, EventId eventId, LogPriority priority,
                        TraceEventType severity, string title, IDictionary<string, object> extraProperties,
                        string messageFormat, params object[] parameters);
    }
}
