''' -----------------------------------------------------------------------------
''' <summary>
''' Enumerates the types of data that can be stored and synced with the server. 
''' </summary>
''' -----------------------------------------------------------------------------
Public Enum OfflineSyncType
    ''' <summary>
    ''' No explicit values: members number from 0 in declaration order, so inserting or
    ''' reordering changes the codes stored and synced.
    ''' </summary>
    SafeCount ' Used on both server and client
    StartingFloatCount ' Used on both server and client
    Banking ' Server uses both SkimDrawer AND banking
    Cashup
    CashReconcilliation
    ChangeRebank
    ChangeReceived
    UserUpdate
    AuditMessage
    BankingFloatCount
    FourEyesPendingFloatCount
End Enum
