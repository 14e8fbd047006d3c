''' <summary>Status of an entity.</summary>
Public Enum EntityStatus
    ''' <summary>
    ''' Values start at 1, so a default zero matches no defined status.
    ''' </summary>
    [New] = 1
    Open = 2
    Closed = 3
    Archive = 4
    Future = 5
End Enum
