''' <summary>
''' Kind of command a menu package response answers; stored as the response's ResponseID.
''' </summary>
Public Enum SessionCommandType
    MenuPackage = 1
End Enum

''' <summary>
''' Status stored with a menu package response, on the values of SessionCommandResponse.ResponseStatus.
''' </summary>
Public Enum SessionProcessStatus As Byte
    Success = SessionCommandResponse.ResponseStatus.Success
    Failure = SessionCommandResponse.ResponseStatus.Error
End Enum

''' <summary>
''' Sub types of the "M" (customer information) rows that Intouch writes.
''' </summary>
Friend Enum CustomerInfoRecordSubType
    FullName
End Enum
