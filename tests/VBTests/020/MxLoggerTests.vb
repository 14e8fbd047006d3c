Imports System.IO
Imports NLog
Imports NLog.Config
Imports NLog.Targets
Imports RENVATEC.Utilities
Imports Xunit

Public Class MxLoggerTests

    ' Fails only on this test's own message, so logging from other tests passes through.
    Private Class FailingTarget
        Inherits Target

        ''' <summary>
        ''' Throwing from Write makes the logging call fail for this one event; every other event is
        ''' accepted and discarded.
        ''' </summary>
        Protected Overrides Sub Write(logEvent As LogEventInfo)
            If logEvent.FormattedMessage.Contains("lost") Then Throw New IOException("target down")
        End Sub
    End Class

    <Fact>
    Public Sub AFailingTarget_SwitchesToTheFallbackFileAndRethrows()
        ' NLog configuration is process-wide, so each test installs its own and resets it to
        ' Nothing in Finally to keep later tests from writing to these targets.
        Dim config As New LoggingConfiguration()
        Dim failing As New FailingTarget()
        config.AddTarget("failing", failing)
        config.LoggingRules.Add(New LoggingRule("*", LogLevel.Trace, failing))
        LogManager.Configuration = config
        Try
            ' LogError is expected to rethrow the target's failure and, as the lines below check,
            ' to add one FileTarget to the live configuration and write the event there.
            Dim ex = Assert.ThrowsAny(Of Exception)(Sub() MxLogger.LogError(MxLogger.LogCategory.File, "order {0} lost", 42))
            Assert.Contains("target down", ex.ToString())

            Dim fallback As FileTarget = LogManager.Configuration.AllTargets.OfType(Of FileTarget)().Single()
            ' Flushing first makes sure the fallback file holds the event before it is read.
            LogManager.Flush()
            ' FileName is a layout, so rendering it with a null event gives the concrete path.
            Dim logFile As String = fallback.FileName.Render(LogEventInfo.CreateNullEvent())
            Dim written As String = File.ReadAllText(logFile)
            ' The message must appear with {0} replaced by 42, together with the exception text.
            Assert.Contains("order 42 lost", written)
            Assert.Contains("target down", written)
        Finally
            LogManager.Configuration = Nothing
        End Try
    End Sub

    <Fact>
    Public Sub ClientLogger_WritesThroughTheConfiguredTargets()
        Dim config As New LoggingConfiguration()
        ' The layout joins level and message with a bar, so one string checks both.
        Dim memory As New MemoryTarget() With {.Layout = "${level}|${message}"}
        config.AddTarget("memory", memory)
        config.LoggingRules.Add(New LoggingRule("*", LogLevel.Trace, memory))
        LogManager.Configuration = config
        Try
            MxClientLogger.LogWarning("till {0} offline", 3)
            ' LogWarning must write at Warn level with {0} replaced by 3.
            Assert.Contains("Warn|till 3 offline", memory.Logs)
        Finally
            LogManager.Configuration = Nothing
        End Try
    End Sub

End Class
