' Message retrieval results, numbered from 1, so no member equals zero.
Namespace BaseSystem.Polling

Public Enum RetrieveMessageStatus
    Success = 1
    InvalidMessageFormat = 2
    NotSuccessful = 3
End Enum

End Namespace
