Imports NLog
Imports NLog.Config
Imports NLog.Targets

''' <summary>
''' Sends NLog's process-wide logging to memory, a line "level|message" an entry, until disposed.
''' A test that uses it belongs in the "NLogConfiguration" collection.
''' </summary>
Public NotInheritable Class MemoryLog
    Implements IDisposable

    Private ReadOnly _target As New MemoryTarget() With {.Layout = "${level}|${message}"}

    Public Sub New()
        Dim config As New LoggingConfiguration()
        config.AddTarget("memory", _target)
        config.LoggingRules.Add(New LoggingRule("*", LogLevel.Trace, _target))
        LogManager.Configuration = config
    End Sub

    Public ReadOnly Property Lines As IList(Of String)
        Get
            Return _target.Logs
        End Get
    End Property

    Public Sub Dispose() Implements IDisposable.Dispose
        LogManager.Configuration = Nothing
    End Sub
End Class
