' Builds the NLog configuration used when nothing else has configured logging: one file target in
' the application's Logs folder that receives every logger at Trace level and above, archiving by
' size. Processes whose AppDomain name contains "LiveLink" get a different file name, layout and
' rolling archive numbering instead. ReconfigureLiveLinkLogger installs this configuration only
' when NLog has no configuration loaded and the process is such a LiveLink process.
Imports NLog
Imports NLog.Config
Imports NLog.Layouts
Imports NLog.Targets

Public Class MxLoggerExceptionConfigProvider
    Private Const Nlogexeption As String = "nlogexception"
    Private Const FileExtension As String = "log"

    Public Shared Function GetDefaultNlogConfiguration() As LoggingConfiguration
        Dim logConfig As New LoggingConfiguration

        ' Step 1. Create targets and add them to the configuration 
        Dim fileTarget As New FileTarget()
        fileTarget.Name = "file"
        fileTarget.Layout = "${longdate} UTC ----------- ${logger}${newline}${message}${newline}${stacktrace}${newline}"
        fileTarget.FileName = $"{GetDefaultLogPath()}{Nlogexeption}.{FileExtension}"
        ' The doubled braces escape the interpolation, leaving NLog's literal {#} archive-number
        ' placeholder in the name.
        fileTarget.ArchiveFileName = $"{GetDefaultArchivePath()}{Nlogexeption}.{{#}}.{FileExtension}"
        fileTarget.ArchiveNumbering = ArchiveNumberingMode.Date
        fileTarget.ArchiveDateFormat = "yyyyMMdd-HHmmss"
        ' Archives once the file passes 1 MiB (1024 × 1024 bytes) and keeps at most 14 archives.
        fileTarget.ArchiveAboveSize = 1048576
        fileTarget.MaxArchiveFiles = 14
        fileTarget.ConcurrentWrites = True
        fileTarget.CreateDirs = True

        If IsLiveLinkProcess Then
            fileTarget.FileName = "${basedir}/Logs/trace.log"
            fileTarget.Layout = "${longdate} UTC|${logger}|${level}|${message}|${machinename}|${assembly-version}|${processid}|${processname}"
            fileTarget.ArchiveFileName = "${basedir}/Logs/archive/trace.{#}.log"
            fileTarget.ArchiveNumbering = ArchiveNumberingMode.Rolling
        End If

        logConfig.AddTarget(Nlogexeption, fileTarget)

        ' Step 2. Define rules
        Dim rule = New LoggingRule("*", LogLevel.Trace, fileTarget)
        logConfig.LoggingRules.Add(rule)

        Return logConfig
    End Function


    Public Shared Sub ReconfigureLiveLinkLogger()

        If LogManager.Configuration Is Nothing AndAlso IsLiveLinkProcess Then
            Dim config As LoggingConfiguration = GetDefaultNlogConfiguration()

            LogManager.Configuration = config
            ' Existing Logger instances keep their old targets until this is called.
            LogManager.ReconfigExistingLoggers()
        End If

    End Sub

    Private Shared Function GetDefaultLogPath() As String

        Return $"{AppDomain.CurrentDomain.BaseDirectory}Logs/"

    End Function

    Private Shared Function GetDefaultArchivePath() As String

        Return $"{GetDefaultLogPath()}archives/"

    End Function

    Private Shared ReadOnly Property IsLiveLinkProcess As Boolean
        Get
            If Not _isLiveLinkProcess.HasValue Then
                ' The AppDomain name is checked once and cached for the rest of the process.
                _isLiveLinkProcess = AppDomain.CurrentDomain.FriendlyName.IndexOf("LiveLink", StringComparison.OrdinalIgnoreCase) >= 0
            End If
            Return _isLiveLinkProcess.Value
        End Get
    End Property

    Private Shared _isLiveLinkProcess As Boolean?
End Class
