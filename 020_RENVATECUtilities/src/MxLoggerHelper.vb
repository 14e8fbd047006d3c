''' <summary>
''' Builds NLog event records: GetLogEventInfo maps the trace event type to an NLog level, formats
''' the message, stamps the event with the current UTC time and attaches a property bag. Before
''' attaching, the bag is topped up with context entries: application name, base directory,
''' instance, machine, and the executing assembly's product and file versions. Each context entry is
''' added only when the caller hasn't supplied that key. MapPriority, GetLogMessage and
''' SetExtraProperties are public and can be used on their own.
''' </summary>
Public Class MxLoggerHelper
#Region "Public Static"

    ''' <summary>
    ''' Keys of the context properties; a caller can override any of them by passing the same key in
    ''' its extra properties.
    ''' </summary>
    Private Const ApplicationName As String = "ApplicationName"
    Private Const ApplicationBase As String = "ApplicationBase"
    Private Const MachineName As String = "MachineName"
    Private Const ProductVersion As String = "ProductVersion"
    Private Const FileVersion As String = "FileVersion"
    Private Const InstanceName As String = "InstanceName"

    Public Shared Function GetLogEventInfo(ByVal category As MxLogger.LogCategory, ByVal eventId As MxLogger.EventId, ByVal priority As MxLogger.LogPriority,
                                           ByVal traceEventType As TraceEventType, ByVal title As String,
                                           ByVal extraProperties As Dictionary(Of String, Object), ByVal messageStringFormat As String,
                                           ByVal ParamArray messageStringParameters() As Object) As NLog.LogEventInfo
        Dim LogLevel As NLog.LogLevel = GetNloLogLevel(traceEventType)
        Dim logMessage As String = GetLogMessage(messageStringFormat, messageStringParameters)
        Dim logEventInfoToLog As NLog.LogEventInfo = New NLog.LogEventInfo(LogLevel, title, Nothing, logMessage, Nothing)
        ' The caller's dictionary is the one filled in, so a dictionary passed in comes back
        ' holding the context keys too; a new one is made only when none is given.
        If extraProperties Is Nothing Then
            extraProperties = New Dictionary(Of String, Object)
        End If
        SetLogContextProperties(extraProperties)

        logEventInfoToLog.Level = GetNloLogLevel(traceEventType)
        logEventInfoToLog.TimeStamp = DateTime.UtcNow

        SetExtraProperties(logEventInfoToLog, extraProperties)

        Return logEventInfoToLog
    End Function

    Private Shared Function GetProductFileVersionInfo() As FileVersionInfo
        ' Uses the assembly that contains this helper, so the versions logged are this library's,
        ' not the host application's.
        Dim file As String = System.Reflection.Assembly.GetExecutingAssembly().Location
        Dim fileVersionInfo As FileVersionInfo = FileVersionInfo.GetVersionInfo(file)
        Return fileVersionInfo
    End Function

    Private Shared Sub SetLogContextProperties(ByRef propertiesToMap As Dictionary(Of String, Object))
        Dim product As FileVersionInfo = GetProductFileVersionInfo()
        ' Each key is added only if absent, which keeps caller-supplied values and avoids the
        ' exception Add throws on a duplicate key.
        If Not propertiesToMap.ContainsKey(ApplicationName) Then propertiesToMap.Add(ApplicationName, GetApplicationName())
        If Not propertiesToMap.ContainsKey(ApplicationBase) Then propertiesToMap.Add(ApplicationBase, AppDomain.CurrentDomain.SetupInformation.ApplicationBase)
        If Not propertiesToMap.ContainsKey(InstanceName) Then propertiesToMap.Add(InstanceName, GetApplicationInstance())
        If Not propertiesToMap.ContainsKey(MachineName) Then propertiesToMap.Add(MachineName, Environment.MachineName)
        If Not propertiesToMap.ContainsKey(ProductVersion) Then propertiesToMap.Add(ProductVersion, product.ProductVersion)
        If Not propertiesToMap.ContainsKey(FileVersion) Then propertiesToMap.Add(FileVersion, product.FileVersion)
    End Sub

    Private Shared Function GetApplicationName() As String
        ' A non-null AppDomainAppId means the code runs under ASP.NET hosting, so the hosted
        ' site's name is used; otherwise the app domain's friendly name is used.
        If Web.HttpRuntime.AppDomainAppId IsNot Nothing Then
            Return Web.Hosting.HostingEnvironment.SiteName
        Else
            Return AppDomain.CurrentDomain.FriendlyName
        End If
    End Function

    Private Shared Function GetApplicationInstance() As Object
        Return "1"
    End Function

    Public Shared Function MapPriority(ByVal priorityToMap As Integer) As MxLogger.LogPriority
        ' Values outside 10 to 30 map to High, 10, 20 and 30 are cast directly to the enum, and
        ' anything else in range maps to Medium. For example, 5 gives High, 15 gives Medium and 20
        ' gives the member whose value is 20.
        If (priorityToMap < 10 OrElse priorityToMap > 30) Then
            Return MxLogger.LogPriority.High
        End If

        Select Case priorityToMap
            Case 20, 30, 10
                Return CType(priorityToMap, MxLogger.LogPriority)
            Case Else
                Return MxLogger.LogPriority.Medium
        End Select
    End Function

    Public Shared Function GetNloLogLevel(ByVal traceEventType As TraceEventType) As NLog.LogLevel
        ' Critical and Error both map to Error, and Warning maps to Warn. Every other type,
        ' including Verbose, maps to Info, so no Debug or Trace level is ever produced.
        Select Case traceEventType
            Case TraceEventType.Error, TraceEventType.Critical
                Return NLog.LogLevel.Error
            Case TraceEventType.Warning
                Return NLog.LogLevel.Warn
            Case Else
                Return NLog.LogLevel.Info
        End Select
    End Function

    Public Shared Function GetLogMessage(ByVal messageStringFormat As String, ByVal ParamArray messageStringParameters() As Object) As String
        Dim logMessage As String
        logMessage = If(Not String.IsNullOrEmpty(messageStringFormat), messageStringFormat, "")

        ' Formats only when there is both a non-empty format and a parameter array; otherwise the
        ' format text is returned as is, or an empty string for Nothing.
        If Not String.IsNullOrEmpty(logMessage) And messageStringParameters IsNot Nothing Then
            Try
                ' On a bad format, such as "{1}" with a single argument, String.Format throws and
                ' the unformatted text is returned.
                logMessage = String.Format(messageStringFormat, messageStringParameters)
            Catch ex As Exception
                ' do not throw a specific logging exception for formatting as for example the policy name
                ' can be invalid and we are not interested in failing throwing an exception
            End Try
        End If

        Return logMessage
    End Function

    Public Shared Sub SetExtraProperties(ByVal logEventInfo As NLog.LogEventInfo, ByVal extraProperties As Dictionary(Of String, Object))
        If extraProperties IsNot Nothing Then
            For Each myKVP As KeyValuePair(Of String, Object) In extraProperties
                ' Entries whose value is Nothing are skipped rather than stored as null
                ' properties.
                If myKVP.Value IsNot Nothing Then
                    logEventInfo.Properties.Add(myKVP.Key, myKVP.Value)
                End If
            Next
        End If
    End Sub

#End Region

End Class
