''' <summary>Type of entity.</summary>
Public Enum EntityType
    ''' <summary>No entity type (general database).</summary>
    None = 0
    ''' <summary>Corporate entity.</summary>
    Corporate = 1
    ''' <summary>Principal entity.</summary>
    Principal = 2
    ''' <summary>Master entity.</summary>
    Master = 3
    ''' <summary>Store entity.</summary>
    Store = 4
End Enum
