''' <summary>
''' Lets long-running work check for cancellation and report a status message.
''' </summary>
Public Interface ITaskController
	Function IsCancelled() As Boolean
	Sub SetStatusMsg(msg As String)
End Interface
