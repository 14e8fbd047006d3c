' Stand-in for the in-house Mx.Logging GrayLog target (not served): an NLog target that the
' project registers under the name "GrayLog". It sends each event as one GELF message in a UDP
' datagram to Host:Port (this machine by default).
Imports System.Net.Sockets
Imports System.Text
Imports NLog
Imports NLog.Targets

Namespace Mx.Logging.GrayLog.Target
    <Target("GrayLog")>
    Public Class GrayLogTarget
        Inherits TargetWithLayout

        Public Property Host As String = "127.0.0.1"
        Public Property Port As Integer = 12201

        Protected Overrides Sub Write(logEvent As LogEventInfo)
            Dim gelf As String = String.Format("{{""version"":""1.1"",""host"":""{0}"",""short_message"":""{1}"",""level"":{2},""_logger"":""{3}""}}",
                                               Escape(Environment.MachineName), Escape(RenderLogEvent(Layout, logEvent)),
                                               SyslogLevel(logEvent.Level), Escape(logEvent.LoggerName))
            Dim datagram As Byte() = Encoding.UTF8.GetBytes(gelf)
            Using client As New UdpClient()
                client.Send(datagram, datagram.Length, Host, Port)
            End Using
        End Sub

        Private Shared Function SyslogLevel(level As LogLevel) As Integer
            If level >= LogLevel.Fatal Then Return 2
            If level >= LogLevel.Error Then Return 3
            If level >= LogLevel.Warn Then Return 4
            If level >= LogLevel.Info Then Return 6
            Return 7
        End Function

        Private Shared Function Escape(text As String) As String
            Return If(text, String.Empty).Replace("\", "\\").Replace("""", "\""").Replace(vbCr, "\r").Replace(vbLf, "\n").Replace(vbTab, "\t")
        End Function
    End Class
End Namespace
