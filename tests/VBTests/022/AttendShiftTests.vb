Imports Brinofen.BusinessObjects
Imports Xunit

Public Class AttendShiftTests

    Private Const ShiftColumns As String = "SELECT 3 AS EmployeeID, 7 AS JobID, 12 AS EntityID, '{0}' AS PayStartTime, '{1}' AS PayEndTime"

    <Fact>
    Public Sub AWorkedShiftOfMoreThanADay_IsLeftOutOfTheValidShifts()
        Dim shifts As New AttendShiftList()
        For Each payTimes As String() In {({"2024-03-04 09:00", "2024-03-04 17:00"}), ({"2024-03-04 09:00", "2024-03-05 21:00"})}
            Dim reader As IDataReader = Query(String.Format(ShiftColumns, payTimes))
            reader.Read()
            shifts.Add(New WorkedShift(reader))
        Next

        Assert.Equal({shifts(0)}, shifts.FindValidShifts())
        Assert.Equal("Shift is greater than 1 day(s).", Assert.Single(shifts(1).ValidationErrors).Text)
    End Sub

End Class
