Imports Brinofen.POS.Common
Imports NLog
Imports NLog.Config
Imports NLog.Targets
Imports Xunit

' Swaps NLog's process-wide configuration: tests that do the same belong in this collection.
<Collection("NLogConfiguration")>
Public Class LogEventTests

    <Fact>
    Public Sub LogEvent_WritesTheMessageToTheTraceOnOneLine()
        ' A memory target records each entry as "level|message", and the rule sends every level
        ' from Trace upward to it.
        Dim config As New LoggingConfiguration()
        Dim memory As New MemoryTarget() With {.Layout = "${level}|${message}"}
        config.AddTarget("memory", memory)
        config.LoggingRules.Add(New LoggingRule("*", LogLevel.Trace, memory))
        LogManager.Configuration = config
        Try
            ' The CRLF inside the message comes out as a single space, so "till 3 offline" is
            ' logged on one line at Warn level.
            LogEvent("till 3" & vbCrLf & "offline", EventLogEntryType.Warning)
            ' The format overload fills {0} with 42 before logging at Info level.
            LogEvent(EventLogEntryType.Information, "store {0} online", 42)

            Assert.Contains("Warn|till 3 offline", memory.Logs)
            Assert.Contains("Info|store 42 online", memory.Logs)
        Finally
            ' Clearing the process-wide configuration stops later tests from logging into this
            ' target.
            LogManager.Configuration = Nothing
        End Try
    End Sub

End Class
