' Puts category-, event- and priority-based logging calls in front of NLog. Every public overload
' calls LogMessage, which builds one LogEventInfo through MxLoggerHelper.GetLogEventInfo and hands
' it to the private Log. The short overloads fill in EventId.Unspecified, DefaultPriority, an
' empty title and no extra properties, and the ToTrace overloads always use LogCategory.Trace. The
' module constructor registers the GrayLog target type before any member runs, so configurations
' that name that target can resolve. If a write fails, Log switches NLog to a default
' configuration, records the failure and the event there, and rethrows.
Imports Mx.Logging.GrayLog.Target
Imports NLog
Imports NLog.Config

Public Module MxLogger
    Public Enum EventId
        WinFormsEvent
        WebEvent
        DataError
        BusinessLogic
        [Service]
        ServerManager
        Unspecified
        Generic
        GeneralDataWarning
        Warning
        Unexpected
        [System]
        OperationWarning
        None
    End Enum

    Public Enum LogCategory
        General
        MxQrouter
        ServerManager
        Polling
        Webservice
        SystemError
        OfflineCashup
        MxClient
        Trace
        Mobile
        InventoryAdjustment
        DataHub
        Workflow
        LoggingConfiguration
        ExternalMessage
        SendExternalMessage
        AlertSystemsTrafficData
        AppErrorOrWarning
        AppFramework
        Application
        Business
        Cvfd
        DAL
        DORLEZA
        Data
        DataIntegration
        DataSync
        DatabaseIo
        DorlezaConsumer
        EDM_FED
        EasyClock
        EpErrorLevel
        [Error]
        Exception
        ExceptionCategory
        Exceptions
        Export
        File
        FileIO
        FingerScanner
        Import
        LiveLink
        LocalError
        Master_Data
        NewPOSSummary
        NewPOSTLD
        Operation
        POS
        POSIntegration
        POSSummary
        Peripheral
        Process
        Radiant
        SCHED_XML_GEN
        SPP
        SalesList
        SqlException
        TimeClockApp
        TimePunchImport
    End Enum

    ''' <summary>
    ''' Verbose is 0, Low 10, Medium 20 and High 30. Normal is an alias of Medium, so both names
    ''' hold 20 and compare equal.
    ''' </summary>
    Public Enum LogPriority
        Low = 10
        Medium = 20
        High = 30
        Normal = Medium
        Verbose = 0
    End Enum

    ''' <summary>
    ''' Extended ids of WinForms client events, passed by MxClientLogger as the integer priority.
    ''' </summary>
    Public Enum WinFormsExtended
        Info
        Warn
        ExceptionExit
    End Enum

    ''' <summary>
    ''' Every overload without a priority argument logs at High (30).
    ''' </summary>
    Public Const DefaultPriority As LogPriority = LogPriority.High

    ''' <summary>
    ''' A module's Sub New is a shared constructor, so it runs once before the first use of any
    ''' member. ReconfigExistingLoggers follows the registration so that loggers created earlier
    ''' pick up targets that use GrayLog.
    ''' </summary>
    Sub New()
        ConfigurationItemFactory.Default.Targets.RegisterDefinition("GrayLog", GetType(GrayLogTarget))
        LogManager.ReconfigExistingLoggers()
    End Sub

    ''' <summary>
    ''' Overloads that take an Integer priority convert it through MxLoggerHelper.MapPriority. The
    ''' ToTrace overloads take a LogPriority and pass it through unchanged.
    ''' </summary>
    Public Sub LogError(category As LogCategory, eventId As EventId, priority As Integer, title As String,
                        extraProperties As Dictionary(Of String, Object), messageFormat As String,
                        ParamArray parameters As Object())
        LogMessage(category, eventId, MxLoggerHelper.MapPriority(priority), TraceEventType.[Error], title,
                   extraProperties, messageFormat, parameters)
    End Sub

    ''' <summary>
    ''' Short form: the event id is Unspecified, the priority is DefaultPriority, the title is empty
    ''' and there are no extra properties.
    ''' </summary>
    Public Sub LogError(category As LogCategory, messageFormat As String, ParamArray parameters As Object())
        LogMessage(category, EventId.Unspecified, DefaultPriority, TraceEventType.[Error], "", Nothing, messageFormat,
                   parameters)
    End Sub

    Public Sub LogWarning(category As LogCategory, eventId As EventId, priority As Integer, title As String,
                          extraProperties As Dictionary(Of String, Object), messageFormat As String,
                          ParamArray parameters As Object())
        LogMessage(category, eventId, MxLoggerHelper.MapPriority(priority), TraceEventType.Warning, title,
                   extraProperties, messageFormat, parameters)
    End Sub

    Public Sub LogWarning(category As LogCategory, messageFormat As String, ParamArray parameters As Object())
        LogMessage(category, EventId.Unspecified, DefaultPriority, TraceEventType.Warning, "", Nothing, messageFormat,
                   parameters)
    End Sub

    Public Sub LogInformation(category As LogCategory, eventId As EventId, priority As Integer, title As String,
                              extraProperties As Dictionary(Of String, Object), messageFormat As String,
                              ParamArray parameters As Object())
        LogMessage(category, eventId, MxLoggerHelper.MapPriority(priority), TraceEventType.Information, title,
                   extraProperties, messageFormat, parameters)
    End Sub

    Public Sub LogInformation(category As LogCategory, messageFormat As String, ParamArray parameters As Object())
        LogMessage(category, EventId.Unspecified, DefaultPriority, TraceEventType.Information, "", Nothing,
                   messageFormat, parameters)
    End Sub

    ''' <summary>
    ''' Writes at the given priority and event id. The category is fixed to Trace, so callers cannot
    ''' choose it here.
    ''' </summary>
    Public Sub LogInformationToTrace([eventId] As EventId, priority As LogPriority, title As String, extraProperties As Dictionary(Of String, Object), messageFormat As String, ParamArray parameters As Object())
        LogMessage(LogCategory.Trace, [eventId], priority, TraceEventType.Information, title, extraProperties, messageFormat, parameters)
    End Sub

    Public Sub LogInformationToTrace(messageFormat As String, ParamArray parameters As Object())
        LogMessage(LogCategory.Trace, EventId.Unspecified, DefaultPriority, TraceEventType.Information, String.Empty, Nothing, messageFormat, parameters)
    End Sub

    Public Sub LogInformationToTrace(priority As LogPriority, messageFormat As String, ParamArray parameters As Object())
        LogMessage(LogCategory.Trace, EventId.Unspecified, priority, TraceEventType.Information, String.Empty, Nothing, messageFormat, parameters)
    End Sub

    Public Sub LogWarningToTrace([eventId] As EventId, priority As LogPriority, title As String,
                                 extraProperties As Dictionary(Of String, Object), messageFormat As String,
                                 ParamArray parameters As Object())
        LogMessage(LogCategory.Trace, [eventId], priority, TraceEventType.Warning, title, extraProperties, messageFormat,
                   parameters)
    End Sub

    Public Sub LogWarningToTrace(priority As LogPriority, messageFormat As String, ParamArray parameters As Object())
        LogMessage(LogCategory.Trace, EventId.Unspecified, priority, TraceEventType.Warning, String.Empty, Nothing,
                   messageFormat, parameters)
    End Sub

    Public Sub LogWarningToTrace(messageFormat As String, ParamArray parameters As Object())
        LogMessage(LogCategory.Trace, EventId.Unspecified, DefaultPriority, TraceEventType.Warning, String.Empty,
                   Nothing, messageFormat, parameters)
    End Sub

    Public Sub LogErrorToTrace([eventId] As EventId, priority As LogPriority, title As String,
                               extraProperties As Dictionary(Of String, Object), messageFormat As String,
                               ParamArray parameters As Object())
        LogMessage(LogCategory.Trace, [eventId], priority, TraceEventType.[Error], title, extraProperties,
                   messageFormat,
                   parameters)
    End Sub

    Public Sub LogErrorToTrace(priority As LogPriority, messageFormat As String, ParamArray parameters As Object())
        LogMessage(LogCategory.Trace, EventId.Unspecified, priority, TraceEventType.[Error], String.Empty, Nothing,
                   messageFormat, parameters)
    End Sub

    Public Sub LogErrorToTrace(messageFormat As String, ParamArray parameters As Object())
        LogMessage(LogCategory.Trace, EventId.Unspecified, DefaultPriority, TraceEventType.[Error], String.Empty,
                   Nothing, messageFormat, parameters)
    End Sub

    ''' <summary>
    ''' Every overload ends here. Callers that need a combination no overload offers, such as a
    ''' non-Trace category with a LogPriority value, call this method directly.
    ''' </summary>
    Public Sub LogMessage([category] As LogCategory, [eventId] As EventId, [priority] As LogPriority,
                          traceEventType As TraceEventType, title As String, extraProperties As Dictionary(Of String, Object),
                          messageStringFormat As String, ParamArray messageStringParameters As Object())
        Dim logE = MxLoggerHelper.GetLogEventInfo([category], [eventId], [priority], traceEventType, title, extraProperties, messageStringFormat, messageStringParameters)
        Log(logE)
    End Sub

    Private Sub Log(logEventInfo As LogEventInfo)
        ' This makes NLog raise errors from targets and configuration instead of swallowing them,
        ' so the Catch below can see them. The setting is process-wide and is set again on every
        ' call.
        LogManager.ThrowExceptions = True
        Try
            ' The LiveLink logger is reconfigured before every write, so its cost is paid on each
            ' log call.
            MxLoggerExceptionConfigProvider.ReconfigureLiveLinkLogger()
            ' GetCurrentClassLogger takes its name from the declaring type of this method, which
            ' is this module, not the code that asked for the log entry.
            Dim logger As NLog.Logger = LogManager.GetCurrentClassLogger()
            logger.Log(logEventInfo)
        Catch ex As Exception
            ' Fallback path: the default configuration replaces the process-wide one, and it stays
            ' in effect after this call returns.
            Dim defaultConfig = MxLoggerExceptionConfigProvider.GetDefaultNlogConfiguration()

            LogManager.Configuration = defaultConfig
            LogManager.ReconfigExistingLoggers()

            ' The fallback logger is looked up by the name stored in the event, not by the module
            ' logger used above.
            Dim myLogger = LogManager.GetLogger(logEventInfo.LoggerName)
            ' The failure is written before the original event, so the event is still recorded
            ' even though the first write failed.
            myLogger.Error(ex)
            myLogger.Log(logEventInfo)
            ' The exception is rethrown even when the fallback succeeds, so callers always see the
            ' failure. If the fallback writes throw as well, ThrowExceptions is still set, and
            ' that newer exception propagates instead.
            Throw

        End Try
    End Sub
End Module
