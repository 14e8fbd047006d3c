' Lists live link command kinds, with label printing as value zero.
Namespace SignalR.Models
    Public Enum LiveLinkCommand
        PrintLabel = &H0
    End Enum
End Namespace
