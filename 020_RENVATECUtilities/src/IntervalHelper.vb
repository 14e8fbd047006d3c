Imports System.Globalization

''' <summary>
''' Gets the interval from RENVATEC using the unqualified datetime format ie HH:mm
''' </summary>
''' <remarks>
''' Any calculations should use the DateTime objects.
''' </remarks>
Public Class IntervalHelper

    ''' <summary>
    ''' Builds a date and time based on the base date provided and
    ''' the interval string.
    ''' </summary>
    ''' <param name="date"></param>
    ''' <param name="interval"></param>
    ''' <returns></returns>
    Public Shared Function BuildDate(ByVal [date] As DateTime, _
                                     ByVal [interval] As String) As DateTime

        ' The invariant short date is month/day/year and is parsed back with the same culture,
        ' so the machine's culture does not affect the date part. The interval must be a time
        ' the invariant parser accepts, such as "14:30".
        Return DateTime.Parse( _
            [date].ToString("d", DateTimeFormatInfo.InvariantInfo) & " " & _
            [interval], DateTimeFormatInfo.InvariantInfo)

    End Function

    ''' <summary>
    ''' Gets the interval part of the provided date as a string.
    ''' </summary>
    ''' <param name="date"></param>
    ''' <returns></returns>
    Public Shared Function GetInterval(ByVal [date] As DateTime) As String
        Return [date].ToString("HH:mm", DateTimeFormatInfo.InvariantInfo)
    End Function

    ''' <summary>
    ''' Calculates the interval after the provided number of minutes
    ''' from the provided interval.
    ''' </summary>        
    ''' <returns></returns>
    Public Shared Function AddMinutes(ByVal minutes As Integer, _
                                      ByVal [interval] As String, _
                                      ByRef spansDay As Boolean) As String


        ' The date part comes from today, so only the time of day is meaningful in the result.
        Dim intervalDate = BuildDate(DateTime.Now, interval)
        Dim shiftedDate = intervalDate.AddMinutes(minutes)
        ' Only the weekday is compared. For example, "23:30" plus 45 gives "00:15" with
        ' spansDay True, and a negative shift past midnight also counts. A shift of exactly
        ' whole weeks reports False.
        spansDay = (shiftedDate.DayOfWeek <> intervalDate.DayOfWeek)
        AddMinutes = GetInterval(shiftedDate)

    End Function

End Class
