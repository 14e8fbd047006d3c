' Lists command outcomes numbered from one: success, bad format, unsuccessful.
Namespace SignalR.Models
    Public Enum LiveLinkCommandStatus
        Success = &H1
        InvalidMessageFormat = &H2
        NotSuccessful = &H3
    End Enum
End Namespace
