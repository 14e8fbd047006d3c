' Declares a parameterless callback signature for lease update notifications.
Namespace SignalR
    Public Delegate Sub LeaseUpdatedEventHandler()
End Namespace
