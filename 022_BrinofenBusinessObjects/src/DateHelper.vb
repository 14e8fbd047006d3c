Imports RENVATEC.Utilities

''' <summary>
''' Date arithmetic shared by the shift and break calculations.
''' </summary>
Public NotInheritable Class DateHelper

    Private Sub New()
    End Sub

    Public Shared Function DateMax(ByVal first As DateTime, ByVal second As DateTime) As DateTime
        Return If(first > second, first, second)
    End Function

    Public Shared Function DateMin(ByVal first As DateTime, ByVal second As DateTime) As DateTime
        Return If(first < second, first, second)
    End Function

    ''' <summary>
    ''' Cuts the range down to the cap. With no cap the whole range comes back; a range wholly
    ''' outside the cap comes back empty (Start equal to End).
    ''' </summary>
    Public Shared Function CapDateRange(ByVal dateCap As Range(Of DateTime), ByVal range As DateRange) As Range(Of DateTime)
        If dateCap Is Nothing Then Return New Range(Of DateTime)(range.Start, range.End)
        Dim start As DateTime = DateMax(range.Start, dateCap.Start)
        Dim [end] As DateTime = DateMin(range.End, dateCap.End)
        If [end] < start Then [end] = start
        Return New Range(Of DateTime)(start, [end])
    End Function

End Class
