' Stand-in for Enterprise Library Logging (not served): LogEntry and Logger.Write as the project
' calls them. No logging configuration is read: each entry goes to the trace listeners, under its
' first category.
Imports System.Collections.Generic

Namespace Microsoft.Practices.EnterpriseLibrary.Logging
    Public Class LogEntry
        Public Property EventId As Integer
        Public Property Title As String
        Public Property Message As String
        Public Property Priority As Integer
        Public Property Severity As TraceEventType
        Public Property ActivityId As Guid
        Public ReadOnly Property Categories As New List(Of String)
        Public ReadOnly Property ExtendedProperties As New Dictionary(Of String, Object)
    End Class

    Public NotInheritable Class Logger
        Public Shared Sub Write(log As LogEntry)
            Dim category As String = If(log.Categories.Count > 0, log.Categories(0), String.Empty)
            Trace.WriteLine(String.Format("{0}|{1}|{2}|{3}|{4}", log.Severity, log.EventId, log.Priority, log.Title, log.Message), category)
        End Sub
    End Class
End Namespace
