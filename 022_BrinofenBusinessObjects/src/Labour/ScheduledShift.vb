Namespace Labour

    ''' <summary>
    ''' A span from the roster rather than from the clock; its hours count as scheduled.
    ''' </summary>
    <Serializable()> _
    Public Class ScheduledShift
        Inherits LabourTimeSpan
    End Class

End Namespace
