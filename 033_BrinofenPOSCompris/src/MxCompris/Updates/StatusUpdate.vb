' Callback type that receives a single status message string.
Namespace MxCompris.Updates
Public Delegate Sub StatusUpdate(ByVal message As String)
End Namespace
