Imports Brinofen.BusinessObjects
Imports Brinofen.Services
Imports Xunit

Public Class ProjectionTests

    ''' <summary>Projection data with fixed totals; records each Adjust call.</summary>
    Private Class FakeProjectionData
        Implements IProjectionData

        Public ReadOnly Adjustments As New List(Of String)

        Public Function qryRENVATECProjectionData_Adjust(itemId As Integer, startInterval As String, endInterval As String, adjustment As Double, simulate As Boolean, ByRef adjusted As Double) As Integer Implements IProjectionData.qryRENVATECProjectionData_Adjust
            Adjustments.Add(String.Format("{0}-{1} x{2} {3}", startInterval, endInterval, adjustment.ToString(Globalization.CultureInfo.InvariantCulture), If(simulate, "simulated", "stored")))
            adjusted = -50
            Return 1
        End Function

        Public Function qryRENVATECProjectionData_GetProjectionTotalByInterval(itemID As Integer, interval As String, original As Boolean) As DataSet Implements IProjectionData.qryRENVATECProjectionData_GetProjectionTotalByInterval
            Dim ds As New DataSet()
            ds.Tables.Add().Columns.Add("Quantity", GetType(Double))
            ds.Tables(0).Rows.Add(If(interval = ProjectionDataService.MaxInterval, 500.0, 100.0))
            Return ds
        End Function

        Public Function qryRENVATECProjectionData_GetByInterval(itemID As Integer, interval As String) As DataSet Implements IProjectionData.qryRENVATECProjectionData_GetByInterval
            Return Nothing
        End Function

        Public Function qryRENVATECProjectionData_ResetAdjustedQuantity() As Integer Implements IProjectionData.qryRENVATECProjectionData_ResetAdjustedQuantity
            Return 0
        End Function
    End Class

    <Theory>
    <InlineData(1.0, 60, "23:30-00:30 x0.75 simulated|23:30-00:30 x0.75 stored")>
    <InlineData(0.5, 0, "23:30-23:55 x0.75 simulated")>
    Public Sub UpdateProjection_StoresTheAdjustmentOnlyWithinTolerance(ByVal tolerance As Double, ByVal window As Integer, ByVal expected As String)
        ' 50 sold against 100 projected with weight 0.5 gives a factor of 0.75; the simulated day
        ' total (500 - 50) must stay below tolerance x 500. The window wraps at midnight, and 0
        ' runs to the end of the day.
        Dim data As New FakeProjectionData()
        ProjectionDataService.Data = data
        Try
            Dim adjuster As New DynamicProjectionAdjuster(4) With {.AdjustmentWeight = 0.5}
            ProjectionDataService.UpdateProjection(7, 50, New DateTime(2024, 1, 2, 23, 30, 0), adjuster, tolerance, window)
            Assert.Equal(expected, String.Join("|", data.Adjustments))
        Finally
            ProjectionDataService.Data = Nothing
        End Try
    End Sub

End Class
