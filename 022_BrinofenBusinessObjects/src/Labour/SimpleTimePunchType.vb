' Lists the four kinds of time punch: shift start, shift end, break start and break end.
Namespace Labour
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Time punch entity types
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Public Enum SimpleTimePunchType
        ''' <summary>
        ''' Implicitly 0, so StartShift is the default.
        ''' </summary>
        StartShift
        EndShift
        StartBreak
        EndBreak
    End Enum
End Namespace
