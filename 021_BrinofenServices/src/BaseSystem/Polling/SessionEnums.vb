' Two independent enums, both numbered from zero: LiveLink is 0, msg_Config is 0.
Namespace BaseSystem.Polling

Public Enum SessionServiceType
    LiveLink = 0
    ServerManager
    LoyaltyHost
    StoreManager
End Enum

Public Enum SessionMessage
    msg_Config
    msg_WMI
    msg_SQL
    msg_Information
    msg_Warning
    msg_Error
End Enum

End Namespace
