Imports RENVATEC.Utilities
Imports Brinofen.Common.Domain

''' <summary>
''' List of Attendance Shift objects
''' </summary>
<Serializable()> _
Partial Public Class AttendShiftList
    Inherits List(Of AttendShift)
    Implements Brinofen.Common.Domain.IValidatable

    ''' <summary>
    ''' Links the break list to their applicable attendance shift In the list.
    ''' </summary>
    ''' <param name="breakList">list of breaks to link to the shift list</param>
    Public Sub LinkBreaks(ByVal breakList As AttendShiftBreakList)
        For Each attbreak As AttendShiftBreak In breakList
            ' This is a linear search per break, so linking costs shifts times breaks.
            Dim shift As AttendShift = FindByAttendShiftID(attbreak.AttendShiftID)
            ' A break whose shift is not in this list is dropped silently, and the Contains check
            ' stops a repeat call from adding the same break twice.
            If Not shift Is Nothing AndAlso Not shift.Breaks.Contains(attbreak) Then
                shift.Breaks.Add(attbreak)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Filtered shift list of all shift which fall within the provided date range.
    ''' </summary>
    ''' <returns>Filtered shift lists of all shifts which fall within the provided date range.</returns>
    Public Function FindShiftsWithStartOrEndInRange(ByVal filter As DateRange) As AttendShiftList
        ' The filter methods return a new list holding the same shift objects, so editing a shift
        ' through the result also changes it here.
        Dim list As AttendShiftList = New AttendShiftList()
        For Each shift As AttendShift In Me
            ' A shift counts if its pay start or pay end lies in the range. A shift that starts
            ' before the range and ends after it is not returned. Or evaluates both checks.
            If filter.IsInRange(shift.PayStartTime, True) Or filter.IsInRange(shift.PayEndTime, True) Then
                list.Add(shift)
            End If
        Next
        Return list

    End Function

    ''' <summary>
    ''' Filtered shift list of all shift which have a start time that falls within the provided date range.
    ''' </summary>
    ''' <returns>Filtered shift lists of all shifts which fall within the provided date range.</returns>
    Public Function FindShiftsWithStartInRange(ByVal filter As DateRange) As AttendShiftList
        Dim list As AttendShiftList = New AttendShiftList()
        For Each shift As AttendShift In Me
            ' Only the pay start is tested, so a shift that began before the range is excluded
            ' even if it runs into it.
            If filter.IsInRange(shift.PayRange.Start, True) Then
                list.Add(shift)
            End If
        Next
        Return list

    End Function


    ''' <summary>
    ''' Filtered shift list for only shift relating to the provided employee.
    ''' </summary>
    ''' <param name="employeeId">ID of the employee</param>
    ''' <returns>Filtered shift list of only shift relating to the specified employee.</returns>
    Public Function FindShiftsByEmployee(ByVal employeeId As Long) As AttendShiftList
        Dim list As AttendShiftList = New AttendShiftList()
        For Each shift As AttendShift In Me
            If shift.EmployeeID = employeeId Then
                list.Add(shift)
            End If
        Next
        Return list

    End Function

    ''' <summary>
    ''' Filtered shift list for only shift that are valid.
    ''' </summary>
    ''' <returns>Filtered shift list of only shift which are valid.</returns>
    Public Function FindValidShifts() As AttendShiftList
        Dim list As AttendShiftList = New AttendShiftList()
        For Each shift As AttendShift In Me
            If (shift.IsValid) Then
                list.Add(shift)
            End If
        Next
        Return list

    End Function

    ''' <summary>
    ''' Finds and returns the shift with the start time populated but not the end time.
    ''' There can only be at maximum one shift with this description. Therefore the first match found is returned.
    ''' </summary>
    ''' <returns>The attendance shift with the start time populated but not the end time</returns>
    Public Function FindActiveShift() As AttendShift
        For Each shift As AttendShift In Me
            ' All four conditions must hold: active, not authorised, start set and end still
            ' DATETIME_NULL. An authorised shift with no end is never returned. If several match,
            ' the first in list order wins.
            If (shift.Active = MxBitField.BitON AndAlso shift.Authorised = MxBitField.BitOFF _
                AndAlso shift.StartTime <> MxConstants.DATETIME_NULL AndAlso shift.EndTime = MxConstants.DATETIME_NULL) Then
                Return shift
            End If
        Next
        ' Nothing means no shift is in progress.
        Return Nothing
    End Function

    ''' <summary>
    ''' Filtered shift list for only shift that are authorised.
    ''' </summary>
    ''' <returns>Filtered shift list of only shift which are authorised.</returns>
    Public Function FindAuthorisedShifts() As AttendShiftList
        Dim list As AttendShiftList = New AttendShiftList()
        For Each shift As AttendShift In Me
            ' Only BitON counts, so any other value is treated as not authorised.
            If shift.Authorised = MxBitField.BitON Then
                list.Add(shift)
            End If
        Next
        Return list

    End Function

    ''' <summary>
    ''' Distinct list of all job IDs that are present for the selected shifts.
    ''' </summary>
    ''' <returns>List of unique Job IDs for the selected shifts.</returns>
    Public Function FindDistinctJobIds() As List(Of Long)
        Dim jobIds As List(Of Long) = New List(Of Long)
        For Each shift As AttendShift In Me
            ' This keeps first-seen order. For example, job IDs 5, 3, 5 give [5, 3]. Contains
            ' makes this quadratic on large lists.
            If Not jobIds.Contains(shift.JobID) Then
                jobIds.Add(shift.JobID)
            End If
        Next
        Return jobIds

    End Function

    ''' <summary>
    ''' Find Attendance shift based on the attend shift ID
    ''' </summary>
    ''' <param name="attendShiftID"></param>
    ''' <returns></returns>
    Public Function FindByAttendShiftID(ByVal attendShiftID As Long) As AttendShift
        For Each attendShift As AttendShift In Me
            If attendShift.AttendShiftID = attendShiftID Then
                Return attendShift
            End If
        Next
        ' Nothing when the ID is absent. If IDs repeat, only the first shift is found.
        Return Nothing
    End Function

#Region "IValidatable Interface"

    Private _validationResults As List(Of ValidationResult) = New List(Of ValidationResult)
    Public ReadOnly Property ValidationResults() As List(Of ValidationResult) Implements Brinofen.Common.Domain.IValidatable.ValidationResults
        Get
            ' The same list instance is returned every time, and nothing in this class clears it,
            ' so results build up until a caller resets them.
            Return _validationResults
        End Get
    End Property

    ''' <summary>
    ''' True while no result in ValidationResults is an error; warnings do not count.
    ''' </summary>
    Public Function IsValid() As Boolean Implements Brinofen.Common.Domain.IValidatable.IsValid
        Return Not _validationResults.Exists(Function(result) result.Type = ValidationResult.ResultType.Error)
    End Function

#End Region

#Region "Constructors"

    ''' <summary>
    ''' Creates a new instance of the <see cref="AttendShiftList"/> class.
    ''' </summary>
    ''' <remarks>
    ''' This is the recommended constructor for creating new instances for use in Windows Forms DataBinding.
    ''' </remarks>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Creates a new instance of the <see cref="AttendShiftList"/> class.
    ''' </summary>
    ''' <param name="reader">A <see cref="IDataReader"/> value containing data with which to populate the object.</param>
    ''' <remarks>
    ''' This is the recommended way of creating instances from values read from the database.
    ''' The data reader used by this constructor CAN contain data from SEVERAL clients.
    ''' </remarks>
    Public Sub New(ByVal reader As IDataReader)
        ' This overload always closes the reader once every row has been read.
        Me.New(reader, True)
    End Sub

    ''' <summary>
    ''' Creates a new instance of the <see cref="AttendShiftList"/> Class.
    ''' </summary>
    ''' <param name="reader">A <see cref="IDataReader"/> Value containing data with which to populate the object.</param>
    ''' <param name="closeAfterRead">Indicate if the reader should be closed after reading.</param>
    ''' <remarks>
    ''' This is the recommended way of creating instances from values read from the database.
    ''' The data reader used by this constructor CAN NOT contain data from SEVERAL clients.
    ''' </remarks>
    Public Sub New(ByVal reader As IDataReader, ByVal closeAfterRead As Boolean)
        MyBase.New()

        While reader.Read()
            Add(New AttendShift(reader, False))
        End While

        ' When closeAfterRead is False, the caller keeps ownership of the reader and must close
        ' it.
        If Not reader.IsClosed AndAlso closeAfterRead Then reader.Close()

    End Sub

    ''' <summary>
    ''' Creates a new instance of the <see cref="AttendShiftList"/> class.
    ''' </summary>
    ''' <param name="table">A <see cref="DataTable"/> containing data with which to populate the object.</param>
    ''' <remarks>
    ''' The data table used by this constructor MUST NOT contain data from SEVERAL clients.
    ''' </remarks>
    Public Sub New(ByVal table As DataTable)
        ' An empty table gives an empty list.
        For Each row As DataRow In table.Rows
            Add(New AttendShift(row))
        Next

    End Sub

#End Region

#Region "Custom methods"

    ''' <summary>
    ''' Converts the list to a list of type <see cref="EntityBase"/>.
    ''' </summary>
    ''' <returns>A <see cref="EntityBase"/> list.</returns>
    Public Function ToBaseList() As List(Of EntityBase)
        ' This is a snapshot, so shifts added to this list later do not appear in it.
        Return New List(Of EntityBase)(ToArray())
    End Function

    ''' <summary>
    ''' Creates a data reader of Me.
    ''' </summary>
    ''' <returns>An <see cref="MxBusinessObjectDataReader(Of AttendShift)"/></returns>
    Public Function CreateReader() As MxBusinessObjectDataReader(Of AttendShift)
        Return New MxBusinessObjectDataReader(Of AttendShift)(Me, AttendShift.ReaderPropertyInformation())
    End Function

    ''' <summary>
    ''' Creates a new list holding a copy of each shift in Me.
    ''' </summary>
    Public Function Copy() As AttendShiftList
        Dim result As AttendShiftList = New AttendShiftList()
        For Each source As AttendShift In Me
            result.Add(New AttendShift(source))
        Next
        Return result

    End Function

#End Region

End Class
