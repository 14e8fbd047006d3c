Imports System.Data.SqlClient
Imports Brinofen.BusinessObjects
Imports Brinofen.Data

''' <summary>
''' Trading days as DayShiftMarkerService builds them from the day markers.
''' </summary>
Public NotInheritable Class MXDayService

    Private Sub New()
    End Sub

    ''' <summary>
    ''' The trading day that holds the time, or Nothing.
    ''' </summary>
    Public Shared Function RetrieveTradingDayInfoForTradingTime(ByVal entityID As Long, ByVal tradingTime As DateTime, Optional ByVal transaction As SqlTransaction = Nothing) As MxDay
        Dim ds As DataSet = MxDayData.qryMMSMXDay_ListByEntityAndTime(entityID, tradingTime, "MxDays", Nothing, transaction)
        Dim days As New MxDayList(ds.Tables(0))
        Return If(days.Count > 0, days(0), Nothing)
    End Function

    ''' <summary>
    ''' The open and close of the trading period of a calendar day.
    ''' </summary>
    Public Shared Sub GetForCalendarDay(ByVal entityID As Long, ByVal calendarDay As DateTime, ByRef dayOpen As DateTime, ByRef dayClose As DateTime)
        MxDayData.qryMMSMXDay_ListByCalendarDay(entityID, calendarDay, dayOpen, dayClose)
    End Sub

End Class
