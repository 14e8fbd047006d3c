''' <summary>Log Event handler </summary>
''' <param name="type">Message type</param>
''' <param name="detail">Log message</param>
Public Delegate Sub LogController(type As String, detail As String)

''' <summary>Alert status to main client </summary>
''' <param name="status">Info message</param>
Public Delegate Sub StatusController(status As String)
