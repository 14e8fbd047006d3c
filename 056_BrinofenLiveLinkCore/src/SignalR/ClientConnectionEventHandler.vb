' Declares the callback signature raised with a client's identifier string.
Namespace SignalR
    Public Delegate Sub ClientConnectionEventHandler(clientId As String)
End Namespace
