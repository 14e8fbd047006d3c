Namespace Labour

    ''' <summary>
    ''' Adds no members of its own to List(Of LabourTimeSpan).
    ''' </summary>
    <Serializable()> _
    Public Class LabourTimeSpanCollection
        Inherits List(Of LabourTimeSpan)
    End Class

End Namespace
