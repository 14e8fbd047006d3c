' Lets callers write any data kind, mark it synced and read which kind it is.
Namespace ICG
    Friend Interface IICGData
        Function UpdateSynced(Optional synced As Short = 1) As Boolean
        Function AddToDB() As Boolean
        ReadOnly Property Type As ICGProcess.ICGDataType
    End Interface
End Namespace
