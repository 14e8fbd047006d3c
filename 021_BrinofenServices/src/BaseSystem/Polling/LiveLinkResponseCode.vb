Namespace BaseSystem.Polling

''' <summary>
''' Each member has an explicit number, so inserting or reordering members does not change the
''' integer of an existing code. Renumbering a member does.
''' </summary>
Public Enum LiveLinkResponseCode
    Success = 0 'OK
    UnknownError = 1 ' Generic error or unknown failure
    DataError = 2 ' Invalid data (non-numeric or prohibited value)
    InvalidConfiguration = 3 ' Invalid or unsupported configuration file
    AwaitingActivation = 4
    LeaseExpired = 5
    LeaseRejected = 6
    ChangeConfigsInMemory = 7
    ChangeConfigsPermanent = 8
    DatabaseUpdate = 9
    DataErrorFlagRecords = 10
    DataErrorInvalidStore = 11
    GetConfiguration = 12
    Backoff = 13
    Offline = 14
    GetStatus = 15
    NewVersion = 16
    POSCommand = 17
    POSCommandData = 18
    Restart = 19
    DownloadFile = 20
    Execute = 21 'runs an executable
    DatabaseQuery = 22
    RetrieveProjectionInfo = 23
    RetrieveFile = 24
    RetrieveOfflineCashupInfo = 25
End Enum

End Namespace
