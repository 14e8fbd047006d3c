Imports System.Data.SqlClient

Namespace Global.Brinofen.Data

''' <summary>
''' Back-office data access: each member runs the stored procedure it is named after (less
''' _Reader/_Scalar) with the call's arguments as parameters.
''' </summary>
Public Module MxDayData

    Public Function qryMMSMXDayShiftMarker_DeleteDaysAndShiftsByDateRange(ByVal entityId As Object, ByVal startDate As Object, ByVal endDate As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        Return DataUtility.ExecuteNonQuery("qryMMSMXDayShiftMarker_DeleteDaysAndShiftsByDateRange", transaction, timeout, DataUtility.Parameter("@EntityId", entityId), DataUtility.Parameter("@StartDate", startDate), DataUtility.Parameter("@EndDate", endDate))
    End Function

    ''' <summary>
    ''' Returns the execute result and hands the marker date back through the ByRef markerDate. The
    ''' caller's current value goes to DataUtility.OutputParameter, the procedure runs, and only
    ''' then is the output copied back into markerDate.
    ''' </summary>
    Public Function qryMMSMXDayShiftMarker_GetLastDayMarkerDate(ByVal entityID As Object, ByRef markerDate As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        Dim markerDateParameter As SqlParameter = DataUtility.OutputParameter("@MarkerDate", markerDate)
        Dim executed As Integer = DataUtility.ExecuteNonQuery("qryMMSMXDayShiftMarker_GetLastDayMarkerDate", transaction, timeout, DataUtility.Parameter("@EntityID", entityID), markerDateParameter)
        ' Must follow ExecuteNonQuery, because the output holds the procedure's value only after
        ' the procedure has run. If ExecuteNonQuery throws, this line is never reached and
        ' markerDate keeps the value the caller passed in.
        DataUtility.ReadOutput(markerDateParameter, markerDate)
        Return executed
    End Function

    ''' <summary>
    ''' Inserts a marker from eight input values and returns the new marker's id through the ByRef
    ''' mXDayShiftMarkerID. It uses the same sequence as
    ''' qryMMSMXDayShiftMarker_GetLastDayMarkerDate: build the output parameter, execute, then
    ''' ReadOutput.
    ''' </summary>
    Public Function qryMMSMXDayShiftMarker_Insert(ByVal markerType As Object, ByVal entityID As Object, ByVal description As Object, ByVal markerDateTime As Object, ByVal posCalendarDay As Object, ByVal source As Object, ByVal registerID As Object, ByVal exclusionRange As Object, ByRef mXDayShiftMarkerID As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        Dim mXDayShiftMarkerIDParameter As SqlParameter = DataUtility.OutputParameter("@MXDayShiftMarkerID", mXDayShiftMarkerID)
        ' The output parameter is appended after the eight inputs. Each input travels under the
        ' name written here, such as exclusionRange as @ExclusionRange, so renaming a procedure
        ' parameter means renaming its string here too.
        Dim executed As Integer = DataUtility.ExecuteNonQuery("qryMMSMXDayShiftMarker_Insert", transaction, timeout, DataUtility.Parameter("@MarkerType", markerType), DataUtility.Parameter("@EntityID", entityID), DataUtility.Parameter("@Description", description), DataUtility.Parameter("@MarkerDateTime", markerDateTime), DataUtility.Parameter("@PosCalendarDay", posCalendarDay), DataUtility.Parameter("@Source", source), DataUtility.Parameter("@RegisterID", registerID), DataUtility.Parameter("@ExclusionRange", exclusionRange), mXDayShiftMarkerIDParameter)
        ' Runs only when the insert returned without an exception; otherwise mXDayShiftMarkerID
        ' still holds the caller's original value.
        DataUtility.ReadOutput(mXDayShiftMarkerIDParameter, mXDayShiftMarkerID)
        Return executed
    End Function

    Public Function qryMMSMXDayShiftMarker_ListByEntityDates_Reader(ByVal entityID As Object, ByVal startTime As Object, ByVal endTime As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryMMSMXDayShiftMarker_ListByEntityDates", transaction, DataUtility.Parameter("@EntityID", entityID), DataUtility.Parameter("@StartTime", startTime), DataUtility.Parameter("@EndTime", endTime))
    End Function

    Public Function qryMMSMXDayShiftMarker_ListMarkerTypeByEntityDates_Reader(ByVal entityID As Object, ByVal startDate As Object, ByVal endDate As Object, ByVal markerType As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryMMSMXDayShiftMarker_ListMarkerTypeByEntityDates", transaction, DataUtility.Parameter("@EntityID", entityID), DataUtility.Parameter("@StartDate", startDate), DataUtility.Parameter("@EndDate", endDate), DataUtility.Parameter("@MarkerType", markerType))
    End Function

    ''' <summary>
    ''' Returns a DataSet instead of a reader. tableName (default table0), the caller's dataSet (or
    ''' Nothing), timeout and fillPrimaryKey all go unchanged to DataUtility.FillDataSet, and its
    ''' DataSet is returned as is.
    ''' </summary>
    Public Function qryMMSMXDayShiftMarker_SelectDayMarkersByEntityTime(ByVal entityId As Object, ByVal markerDate As Object, ByVal markerType As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryMMSMXDayShiftMarker_SelectDayMarkersByEntityTime", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@EntityId", entityId), DataUtility.Parameter("@MarkerDate", markerDate), DataUtility.Parameter("@MarkerType", markerType))
    End Function

    ''' <summary>
    ''' Inserts a shift from fourteen input values, mXDayID first and clerkName last, and returns
    ''' the new id through the ByRef mXDayShiftID. As in the other inserts, the id is read from the
    ''' output only after ExecuteNonQuery completes.
    ''' </summary>
    Public Function qryMMSMXDayShift_Insert(ByVal mXDayID As Object, ByVal shiftType As Object, ByVal shiftNumber As Object, ByVal shiftOpen As Object, ByVal shiftClose As Object, ByVal title As Object, ByVal description As Object, ByVal exportComplete As Object, ByVal accountsExportComplete As Object, ByVal source As Object, ByVal authorisedBy As Object, ByVal registerID As Object, ByVal clerkID As Object, ByVal clerkName As Object, ByRef mXDayShiftID As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        Dim mXDayShiftIDParameter As SqlParameter = DataUtility.OutputParameter("@MXDayShiftID", mXDayShiftID)
        Dim executed As Integer = DataUtility.ExecuteNonQuery("qryMMSMXDayShift_Insert", transaction, timeout, DataUtility.Parameter("@MXDayID", mXDayID), DataUtility.Parameter("@ShiftType", shiftType), DataUtility.Parameter("@ShiftNumber", shiftNumber), DataUtility.Parameter("@ShiftOpen", shiftOpen), DataUtility.Parameter("@ShiftClose", shiftClose), DataUtility.Parameter("@Title", title), DataUtility.Parameter("@Description", description), DataUtility.Parameter("@ExportComplete", exportComplete), DataUtility.Parameter("@AccountsExportComplete", accountsExportComplete), DataUtility.Parameter("@Source", source), DataUtility.Parameter("@AuthorisedBy", authorisedBy), DataUtility.Parameter("@RegisterID", registerID), DataUtility.Parameter("@ClerkID", clerkID), DataUtility.Parameter("@ClerkName", clerkName), mXDayShiftIDParameter)
        DataUtility.ReadOutput(mXDayShiftIDParameter, mXDayShiftID)
        Return executed
    End Function

    Public Function qryMMSMXDayShift_ListByEntityDates_Reader(ByVal entityID As Object, ByVal startTime As Object, ByVal endTime As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryMMSMXDayShift_ListByEntityDates", transaction, DataUtility.Parameter("@EntityID", entityID), DataUtility.Parameter("@StartTime", startTime), DataUtility.Parameter("@EndTime", endTime))
    End Function

    ''' <summary>
    ''' Neither delete here calls the other. The only way these methods offer to tie several deletes
    ''' together is passing one SqlTransaction to each call.
    ''' </summary>
    Public Function qryMMSMXDay_DeleteDaysByRange(ByVal entityId As Object, ByVal startTime As Object, ByVal endTime As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        Return DataUtility.ExecuteNonQuery("qryMMSMXDay_DeleteDaysByRange", transaction, timeout, DataUtility.Parameter("@EntityId", entityId), DataUtility.Parameter("@StartTime", startTime), DataUtility.Parameter("@EndTime", endTime))
    End Function

    Public Function qryMMSMXDay_Insert(ByVal entityId As Object, ByVal startTime As Object, ByVal endTime As Object, ByVal value4 As Object, ByVal dayTitle As Object, ByRef newID As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        Dim newIDParameter As SqlParameter = DataUtility.OutputParameter("@NewID", newID)
        Dim executed As Integer = DataUtility.ExecuteNonQuery("qryMMSMXDay_Insert", transaction, timeout, DataUtility.Parameter("@EntityId", entityId), DataUtility.Parameter("@StartTime", startTime), DataUtility.Parameter("@EndTime", endTime), DataUtility.Parameter("@Value4", value4), DataUtility.Parameter("@DayTitle", dayTitle), newIDParameter)
        DataUtility.ReadOutput(newIDParameter, newID)
        Return executed
    End Function

    ''' <summary>
    ''' Fills a DataSet and also returns two outputs, periodOpen and periodClose, through ByRef
    ''' arguments. Both output parameters are created before the fill and passed after the two
    ''' inputs.
    ''' </summary>
    Public Function qryMMSMXDay_ListByCalendarDay(ByVal entityID As Object, ByVal calendarDay As Object, ByRef periodOpen As Object, ByRef periodClose As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Dim periodOpenParameter As SqlParameter = DataUtility.OutputParameter("@PeriodOpen", periodOpen)
        Dim periodCloseParameter As SqlParameter = DataUtility.OutputParameter("@PeriodClose", periodClose)
        Dim result As DataSet = DataUtility.FillDataSet("qryMMSMXDay_ListByCalendarDay", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@EntityID", entityID), DataUtility.Parameter("@CalendarDay", calendarDay), periodOpenParameter, periodCloseParameter)
        ' Both outputs are read only after FillDataSet has returned. If the fill throws,
        ' periodOpen and periodClose keep the caller's values.
        DataUtility.ReadOutput(periodOpenParameter, periodOpen)
        DataUtility.ReadOutput(periodCloseParameter, periodClose)
        Return result
    End Function

    Public Function qryMMSMXDay_ListByEntityAndTime(ByVal entityID As Object, ByVal time As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryMMSMXDay_ListByEntityAndTime", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@EntityID", entityID), DataUtility.Parameter("@Time", time))
    End Function

    Public Function qryMMSMXDay_ListByEntityDates(ByVal entityID As Object, ByVal startDate As Object, ByVal endDate As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryMMSMXDay_ListByEntityDates", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@EntityID", entityID), DataUtility.Parameter("@StartDate", startDate), DataUtility.Parameter("@EndDate", endDate))
    End Function

End Module

End Namespace
