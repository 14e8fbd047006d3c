' Answers IProjectionData queries for CurrentDay from DMPC XML data, turning interval strings such
' as "10:30" into integers like 1030 before calling Data. Results come back in small DataSets
' built here, and an adjustment reports its adjusted amount through a ByRef argument.
Imports System.Data

Public Class XmlProjectionData
    Inherits XmlDataBase
    Implements IProjectionData

    Public Sub New(ByVal data As DmpcXmlData, ByVal currentDay As DateTime)
        MyBase.New(data, currentDay)
    End Sub

    ''' <summary>
    ''' Always returns 0; the only outcome is the adjusted value passed back ByRef, and simulate is
    ''' passed unchanged to AdjustIntervals.
    ''' </summary>
    Public Function qryRENVATECProjectionData_Adjust(ByVal itemId As Integer, ByVal startInterval As String, ByVal endInterval As String, ByVal adjustment As Double, ByVal simulate As Boolean, ByRef adjusted As Double) As Integer Implements IProjectionData.qryRENVATECProjectionData_Adjust
        Dim result As SoldProjectedInfo = Data.AdjustIntervals(CurrentDay, itemId, CInt(startInterval.Replace(":", "")), CInt(endInterval.Replace(":", "")), adjustment, simulate)
        adjusted = result.Adjusted
        Return 0
    End Function

    Public Function qryRENVATECProjectionData_GetByInterval(ByVal itemID As Integer, ByVal interval As String) As DataSet Implements IProjectionData.qryRENVATECProjectionData_GetByInterval
        ' Uses the same interval as both bounds to sum a single interval; only ItemID, Interval,
        ' Quantity and AdjustedQuantity are filled, so the other columns stay DBNull.
        Dim result As SoldProjectedInfo = Data.GetSumBetweenIntervalsForADate(CurrentDay, itemID, CInt(interval.Replace(":", "")), CInt(interval.Replace(":", "")))
        Dim ds As New DataSet
        Dim dt As DataTable = CreateDataTable()
        Dim dr As DataRow = dt.NewRow()
        dr!ItemID = itemID
        dr!Interval = interval
        dr!Quantity = result.Projected
        dr!AdjustedQuantity = result.Adjusted
        dt.Rows.Add(dr)
        ' AcceptChanges marks the row as unchanged instead of added.
        dt.AcceptChanges()
        ds.Tables.Add(dt)
        Return ds
    End Function

    Public Function qryRENVATECProjectionData_GetProjectionTotalByInterval(ByVal itemID As Integer, ByVal interval As String, ByVal original As Boolean) As DataSet Implements IProjectionData.qryRENVATECProjectionData_GetProjectionTotalByInterval
        ' Sums from interval 0 up to the given one, giving a running total; original chooses the
        ' projected sum, and otherwise the adjusted sum is used.
        Dim result As SoldProjectedInfo = Data.GetSumBetweenIntervalsForADate(CurrentDay, itemID, 0, CInt(interval.Replace(":", "")))
        Dim ds As New DataSet
        Dim dt As New DataTable
        dt.Columns.Add("Quantity", GetType(Double))
        Dim dr As DataRow = dt.NewRow()
        dr!Quantity = IIf(original, result.Projected, result.Adjusted)
        dt.Rows.Add(dr)
        dt.AcceptChanges()
        ds.Tables.Add(dt)
        Return ds
    End Function

    ''' <summary>
    ''' Has no Return statement, so it yields the default 0 after resetting every adjustment for
    ''' CurrentDay.
    ''' </summary>
    Public Function qryRENVATECProjectionData_ResetAdjustedQuantity() As Integer Implements IProjectionData.qryRENVATECProjectionData_ResetAdjustedQuantity
        Data.ResetAllAdjustments(CurrentDay)
    End Function

    Private Function CreateDataTable() As DataTable
        Dim dt As New DataTable()
        dt.Columns.Add("ProjectionDataID", GetType(Integer))
        dt.Columns.Add("ProjectionID", GetType(Integer))
        dt.Columns.Add("ItemID", GetType(Integer))
        dt.Columns.Add("Interval", GetType(String))
        dt.Columns.Add("Quantity", GetType(Double))
        dt.Columns.Add("AdjustedQuantity", GetType(Double))
        dt.Columns.Add("OnHand", GetType(Double))
        dt.Columns.Add("Cooked", GetType(Double))
        Return dt
    End Function

End Class
