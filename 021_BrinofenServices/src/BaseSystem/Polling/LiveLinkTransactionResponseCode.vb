' Transaction response codes; implicitly numbered, so Unsynced is 0, WrongEntity 3.
Namespace BaseSystem.Polling

Public Enum LiveLinkTransactionResponseCode
    Unsynced
    Sync
    DataError
    WrongEntity

End Enum

End Namespace
