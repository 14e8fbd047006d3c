' Declares the callback signature carrying a connection identifier and shift validation.
Imports Brinofen.BusinessObjects.LiveLink.Custom

Namespace SignalR
    Public Delegate Sub ValidateTimeBanditEventHandler(connectionId As String, timeBanditShiftValidation As TimeBanditShiftValidation)
End Namespace
