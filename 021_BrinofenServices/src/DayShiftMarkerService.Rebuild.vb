Imports Brinofen.BusinessObjects
Imports RENVATEC.Utilities
Imports Brinofen.Data.MxDayData

''' <summary>
''' Rebuilding trading days and their shifts from the day/shift markers.
''' </summary>
Partial Public Class DayShiftMarkerService

  ''' <summary>
  ''' Rebuilds the trading days from the entity's day markers between startDate and endDate, then
  ''' the shifts of every day in that span. Where the rule asks for it, a day in the span without a
  ''' day marker first gets one at the rule's start time ("AutoMarker").
  ''' </summary>
  Private Shared Sub RebuildDaysAndDayShifts(ByVal entityId As Long, ByVal startDate As Date, ByVal endDate As Date,
                                             ByVal transaction As SqlClient.SqlTransaction)
    Dim rule As MxDayRule = MXDayRulesService.GetRuleByEntityID(entityId)
    Dim markers As MxDayShiftMarkerList = ListDayMarkers(entityId, startDate, endDate, rule, transaction)

    If rule.PopulateMissingMarkers AndAlso startDate > MxConstants.SQL_MINDATETIME.AddDays(missingMarkerSearchExtraDays) AndAlso
       endDate < MxConstants.SQL_MAXDATETIME.AddDays(-missingMarkerSearchExtraDays) Then
      ' Markers just outside the span count too, so a day whose marker falls a little early or
      ' late is not given a second one.
      markers = ListDayMarkers(entityId, startDate.AddDays(-missingMarkerSearchExtraDays), endDate.AddDays(missingMarkerSearchExtraDays), rule, transaction)
      Dim day As Date = startDate.Date
      Do While day <= endDate.Date
        Dim current As Date = day
        If Not markers.Exists(Function(m) m.MarkerDateTime.Date = current) Then
          InsertDayShiftMarker(New MxDayShiftMarker(0, rule.MarkerType(), entityId, missingMarkerDescription,
                                                    current.Add(rule.StartTime.TimeOfDay), MxConstants.DATETIME_NULL, "Auto Generated", 0), ExclusionRange, transaction)
        End If
        day = day.AddDays(1)
      Loop
      markers = ListDayMarkers(entityId, startDate, endDate, rule, transaction)
    End If

    ' Each marker, and the start of the span, gets the days on either side of it.
    MaintainDays(entityId, startDate, rule, transaction)
    For Each marker As MxDayShiftMarker In markers
      If marker.MarkerDateTime >= startDate AndAlso marker.MarkerDateTime <= endDate Then
        MaintainDays(entityId, marker.MarkerDateTime, rule, transaction)
      End If
    Next

    For Each day As MxDay In ListDaysByRange(entityId, startDate, endDate, transaction)
      RebuildDayShiftsForOneDay(day, rule, transaction)
      CloseOpenShifts(day, transaction)
    Next
  End Sub

  ''' <summary>
  ''' Replaces the shifts of a day: each day-shift marker inside the day ends one shift and starts
  ''' the next, up to the rule's MaxShiftsPerDay, and the last shift runs to the day's close. Shift
  ''' titles come from the marker's description, then the rule's ShiftNames (comma separated).
  ''' </summary>
  Private Shared Sub RebuildDayShiftsForOneDay(ByVal day As MxDay, ByVal rule As MxDayRule, ByVal transaction As SqlClient.SqlTransaction)
    qryMMSMXDayShift_DeleteByDayID(day.MXDayID, transaction)

    Dim markers As MxDayShiftMarkerList
    Using rdr As IDataReader = qryMMSMXDayShiftMarker_ListMarkerTypeByEntityDates_Reader(day.EntityID, day.DayOpen, day.DayClose, MxDayShiftMarker.MxMarkerType.DayShift, transaction)
      markers = New MxDayShiftMarkerList(rdr, True)
    End Using
    markers.Sort(Function(a, b) a.MarkerDateTime.CompareTo(b.MarkerDateTime))

    Dim shiftNames As String() = If(rule.ShiftNames, String.Empty).Split(","c)
    Dim shiftOpen As DateTime = day.DayOpen
    Dim openTitle As String = Nothing
    Dim index As Integer = 0
    For Each marker As MxDayShiftMarker In markers
      If index >= rule.MaxShiftsPerDay - 1 Then Exit For
      If marker.MarkerDateTime <= day.DayOpen OrElse marker.MarkerDateTime >= day.DayClose Then Continue For
      InsertDayShift(New MxDayShift(day.MXDayID, index + 1, shiftOpen, marker.MarkerDateTime, GetDayShiftTitle(shiftNames, index, openTitle)), transaction)
      shiftOpen = marker.MarkerDateTime
      openTitle = marker.Description
      index += 1
    Next
    InsertDayShift(New MxDayShift(day.MXDayID, index + 1, shiftOpen, day.DayClose, GetDayShiftTitle(shiftNames, index, openTitle)), transaction)
  End Sub

  Private Shared Function ListDayMarkers(ByVal entityId As Long, ByVal startDate As Date, ByVal endDate As Date, ByVal rule As MxDayRule,
                                         ByVal transaction As SqlClient.SqlTransaction) As MxDayShiftMarkerList
    Using rdr As IDataReader = qryMMSMXDayShiftMarker_ListMarkerTypeByEntityDates_Reader(entityId, startDate, endDate, rule.MarkerType(), transaction)
      Return New MxDayShiftMarkerList(rdr, True)
    End Using
  End Function

End Class
