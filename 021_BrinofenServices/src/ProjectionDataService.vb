' Reads and adjusts the per-item projected quantities held by the data layer, where each quantity
' is a running total up to an "HH:mm" interval. Reads and writes go through the shared Data
' property, so whatever implementation is assigned there serves every caller in the process.
' UpdateProjection is the write path. It reads the original and current totals, asks a
' DynamicProjectionAdjuster for a factor, and runs the same Adjust call twice: first with simulate
' set, to predict the effect, and then for real only if that effect stays within the tolerance.
' Errors go to the "Service Policy" exception policy, which decides whether to rethrow or to let a
' default value through.
Imports Brinofen.Data
Imports Brinofen.BusinessObjects
Imports RENVATEC.Utilities
Imports Microsoft.Practices.EnterpriseLibrary.ExceptionHandling

Public Module ProjectionDataService

    ''' <summary>
    ''' Backing field shared by the whole module, so an implementation assigned through Data
    ''' replaces the database one for every later call.
    ''' </summary>
    Private _data As IProjectionData

    Public Property Data() As IProjectionData
        Get
            ' Lazy creation: the database-backed implementation is built on first read only if
            ' nothing was assigned before.
            If _data Is Nothing Then
                _data = New DatabaseProjectionData
            End If
            Return _data
        End Get
        Set(ByVal value As IProjectionData)
            _data = value
        End Set
    End Property

    ' MaxInterval should be set such that all projections are caught given the logic used to
    ' load projection data from legacy. Currently this consists of using the max(interval) value
    ' with a return transaction greater than zero.
    '
    Public Const MaxInterval As String = "23:55"

    ' Returns the interval time that contains 'time' given a starting time and the 'interval' length
    ' based on the interval.
    Public Function GetIntervalDateTime(ByVal time As DateTime, ByVal interval As Short) As DateTime
        ' Rounds the minute down to the start of its interval and drops seconds, for example
        ' 10:47:38 with interval 15 gives 47 Mod 15 = 2, so 10:45:00. An interval of zero makes
        ' Mod throw DivideByZeroException.
        Dim minutes As Integer = time.Minute
        minutes = time.Minute - (minutes Mod interval)
        Return New DateTime(time.Year, time.Month, time.Day, time.Hour, minutes, 0)
    End Function
    Public Function GetIntervalForTime(ByVal time As DateTime, ByVal interval As Short) As String
        ' Produces the "HH:mm" key the projection queries expect, so 10:47 with a 15-minute
        ' interval becomes "10:45".
        Return GetIntervalDateTime(time, interval).ToString("HH:mm")
    End Function
    ''' <summary>
    ''' Totals are cumulative up to an interval, so the difference is the quantity projected between
    ''' the two, for example 40 up to "10:00" and 65 up to "10:30" gives 25. The current, adjusted
    ''' totals are used, not the originals.
    ''' </summary>
    Public Function GetProjectedBetweenIntervals(ByVal itemID As Integer, ByVal interval1 As String, ByVal interval2 As String) As Double
        Dim projectedToInterval1 As Double = GetProjectionTotalByInterval(itemID, interval1, False)
        Dim projectedToInterval2 As Double = GetProjectionTotalByInterval(itemID, interval2, False)
        ' An interval without a projection row counts as nothing projected yet.
        If projectedToInterval1 = Double.MinValue Then projectedToInterval1 = 0
        If projectedToInterval2 = Double.MinValue Then projectedToInterval2 = 0
        Return projectedToInterval2 - projectedToInterval1
    End Function
    Public Function GetByInterval(ByVal itemID As Integer, ByVal interval As String) As DataRow
        Dim results As DataSet = Nothing
        Try
            ' When the exception policy swallows an error, results stays Nothing and the row check
            ' below decides the return value.
            results = Data.qryRENVATECProjectionData_GetByInterval(itemID, interval)
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        If DataSetHasRows(results) = True Then
            ' Only the first row is returned; callers get Nothing when no row matches.
            Return results.Tables(0).Rows(0)
        End If
        Return Nothing
    End Function
    Public Function ResetAdjustedQuantity() As Integer
        ' Stays -1 when the exception policy swallows a failure, which sets it apart from a real
        ' count.
        Dim returnVal As Integer = -1
        Try
            returnVal = Data.qryRENVATECProjectionData_ResetAdjustedQuantity()
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return returnVal
    End Function
    Public Sub UpdateProjection(ByVal itemId As Integer, ByVal actualSold As Double, ByVal currentTime As Date, ByVal calculator As DynamicProjectionAdjuster, ByVal tolerance As Double, ByVal window As Integer)
        Dim interval As String = currentTime.ToString("HH:mm")

        ' Determine the absolute tolerance based on the projected total
        Dim totalProjected As Double = GetProjectionTotalByInterval(itemId, MaxInterval, True)
        Dim absoluteTolerance As Double = tolerance * totalProjected

        MxClientLogger.LogInfo("Update projections for item {0} and interval {1}.", itemId, interval)

        Dim projectedToInterval As Double = GetProjectionTotalByInterval(itemId, currentTime.ToString("HH:mm"), False)
        Dim projectedTotal As Double = GetProjectionTotalByInterval(itemId, MaxInterval, False)
        ' The factor comes from how actual sales compare with what was projected up to now; the
        ' calculator's AdjustmentWeight is only logged here.
        Dim adjustment As Double = calculator.CalculateAdjustment(projectedToInterval, actualSold)
        ' A factor of 1 changes nothing and a factor of zero or less is rejected; Adjust applies
        ' the same guard.
        If adjustment > 0 And adjustment <> 1 Then
            ' Returns the predicted new total: the current total plus the change the data layer
            ' reports with simulate set, for example 200 + 15 = 215, which is within a tolerance
            ' of 20 of an original 200.
            Dim simulated As Double = SimulateAdjustment(itemId, interval, adjustment, window)
            ' The adjustment is written only when the simulated result stays within the absolute
            ' tolerance of the original total. Otherwise nothing is stored and only the log records why.
            If Math.Abs(simulated - totalProjected) < absoluteTolerance Then
                Dim adjusted As Double = Adjust(itemId, interval, adjustment, window)
                MxClientLogger.LogInfo("Update projections complete. Adjustment: {0}, Adjusted: {1}, Weight: {2}, Sold: {3}, Projected To Interval: {4}, Projected Total: {5})", adjustment, adjusted, calculator.AdjustmentWeight.ToString("0.00"), actualSold.ToString("0.00"), projectedToInterval.ToString("0.00"), projectedTotal)
            Else
                MxClientLogger.LogInfo("Update projections complete, no adjustment made due to effect of adjustment {0} exceeding tolerance {1}, Adjustment: {2}, Weight: {3}, Sold: {4}, Projected To Interval: {5}, Projected Total: {6})", simulated, absoluteTolerance, adjustment, calculator.AdjustmentWeight.ToString("0.00"), actualSold.ToString("0.00"), projectedToInterval.ToString("0.00"), projectedTotal)
            End If
        Else
            MxClientLogger.LogInfo("Updating projections complete, no adjustment made. Weight: {0}, Sold={1}, Projected  To Interval={2}, Projected Total: {3}", calculator.AdjustmentWeight.ToString("0.00"), actualSold.ToString("0.00"), projectedToInterval.ToString("0.00"), projectedTotal)
        End If
    End Sub
    ''' <summary>
    ''' Returns the cumulative quantity up to the interval; the default MaxInterval gives the whole
    ''' day. Original selects the unadjusted figures. Double.MinValue marks a missing row, so
    ''' callers must test for it before doing arithmetic.
    ''' </summary>
    Public Function GetProjectionTotalByInterval(ByVal itemID As Integer, Optional ByVal interval As String = MaxInterval, Optional ByVal original As Boolean = False) As Double
        Dim results As DataSet = Nothing
        Try
            results = Data.qryRENVATECProjectionData_GetProjectionTotalByInterval(itemID, interval, original)
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        If DataSetHasRows(results) Then
            ' Only the first row's Quantity column is read.
            Return CDbl(results.Tables(0).Rows(0).Item("Quantity"))
        Else
            Return Double.MinValue
        End If
    End Function
    Friend Function Adjust(ByVal itemID As Integer, ByVal interval As String, ByVal adjustment As Double, ByVal window As Double) As Double
        ' The plain overload always applies the adjustment for real.
        Return Adjust(itemID, interval, adjustment, window, False)
    End Function
    Friend Function Adjust(ByVal itemID As Integer, ByVal interval As String, ByVal adjustment As Double, ByVal window As Double, ByVal simulate As Boolean) As Double
        ' Returns zero change without touching the data layer when the factor would be neutral or
        ' invalid.
        If adjustment = 1 OrElse adjustment <= 0 Then
            Return 0
        End If

        Dim returnVal As Double = 0D

        ' A fixed date is prepended so the "HH:mm" string parses as a time of day; only the time
        ' part is used afterwards.
        Dim start As DateTime = DateTime.Parse("14 Nov 2007 " + interval)
        ' Window is in minutes, for example "10:30" with 60 gives "11:30". Only the time is kept,
        ' so "23:30" with 60 wraps to "00:30".
        Dim stopTime As DateTime = start.AddMinutes(window) ' Ok to add negative amount
        Dim [stop] As String = stopTime.ToString("HH:mm")
        ' A window of zero means the adjustment runs from the interval to the end of the day.
        If window = 0 Then [stop] = MaxInterval

        Try
            ' The adjusted amount comes back through the ByRef argument. With simulate set, the
            ' call is expected to report without storing, which SimulateAdjustment relies on.
            Data.qryRENVATECProjectionData_Adjust(itemID, interval, [stop], adjustment, simulate, returnVal)
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        Return returnVal
    End Function
    Friend Function SimulateAdjustment(ByVal itemId As Integer, ByVal interval As String, ByVal adjustment As Double, ByVal window As Double) As Double
        Return GetProjectionTotalByInterval(itemId) + Adjust(itemId, interval, adjustment, window, True)
    End Function

    Private Class DatabaseProjectionData
        Implements IProjectionData

        Public Function qryRENVATECProjectionData_Adjust(ByVal itemId As Integer, ByVal startInterval As String, ByVal endInterval As String, ByVal adjustment As Double, ByVal simulate As Boolean, ByRef adjusted As Double) As Integer Implements BusinessObjects.IProjectionData.qryRENVATECProjectionData_Adjust
            ' Each method forwards to the static data-access call with fixed trailing arguments,
            ' and returns its result unchanged.
            Return ProjectionDataData.qryRENVATECProjectionData_Adjust(itemId, startInterval, endInterval, adjustment, simulate, adjusted, Nothing, 0, False)
        End Function

        Public Function qryRENVATECProjectionData_GetByInterval(ByVal itemID As Integer, ByVal interval As String) As DataSet Implements BusinessObjects.IProjectionData.qryRENVATECProjectionData_GetByInterval
            Return ProjectionDataData.qryRENVATECProjectionData_GetByInterval(itemID, interval, "table0", Nothing, Nothing, 0, False)
        End Function

        Public Function qryRENVATECProjectionData_GetProjectionTotalByInterval(ByVal itemID As Integer, ByVal interval As String, ByVal original As Boolean) As DataSet Implements BusinessObjects.IProjectionData.qryRENVATECProjectionData_GetProjectionTotalByInterval
            Return ProjectionDataData.qryRENVATECProjectionData_GetProjectionTotalByInterval(itemID, interval, original, "table0", Nothing, Nothing, 0, False)
        End Function

        Public Function qryRENVATECProjectionData_ResetAdjustedQuantity() As Integer Implements BusinessObjects.IProjectionData.qryRENVATECProjectionData_ResetAdjustedQuantity
            Return ProjectionDataData.qryRENVATECProjectionData_ResetAdjustedQuantity(Nothing, 0, False)
        End Function
    End Class

End Module
