Imports RENVATEC.Utilities

''' <summary>
''' The day markers around a time, from the row of qryMMSMXDayShiftMarker_SelectDayMarkersByEntityTime:
''' the nearest before it (Lower), at it (Mid) and after it (Upper), each with its POS calendar day.
''' A bound exists when its column holds a date; no row means none exists.
''' </summary>
Public Class MarkerRange

    Public Sub New(ByVal row As DataRow)
        LowerBoundExists = Read(row, "LowerMarker", _LowerMarker)
        MidBoundExists = Read(row, "MidMarker", _MidMarker)
        UpperBoundExists = Read(row, "UpperMarker", _UpperMarker)
        Read(row, "LowerPosCalendarDay", _LowerPosCalendarDay)
        Read(row, "MidPosCalendarDay", _MidPosCalendarDay)
        Read(row, "UpperPosCalendarDay", _UpperPosCalendarDay)
    End Sub

    Public ReadOnly Property LowerBoundExists As Boolean
    Public ReadOnly Property MidBoundExists As Boolean
    Public ReadOnly Property UpperBoundExists As Boolean
    Public ReadOnly Property LowerMarker As DateTime
    Public ReadOnly Property MidMarker As DateTime
    Public ReadOnly Property UpperMarker As DateTime
    Public ReadOnly Property LowerPosCalendarDay As DateTime
    Public ReadOnly Property MidPosCalendarDay As DateTime
    Public ReadOnly Property UpperPosCalendarDay As DateTime

    Private Shared Function Read(ByVal row As DataRow, ByVal column As String, ByRef value As DateTime) As Boolean
        value = MxConstants.DATETIME_NULL
        If row Is Nothing OrElse Not row.Table.Columns.Contains(column) OrElse IsDBNull(row(column)) Then Return False
        value = Convert.ToDateTime(row(column))
        Return True
    End Function

End Class
