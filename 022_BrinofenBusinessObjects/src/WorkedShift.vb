''' <summary>
''' Defines a message-only exception and a shift type that adds pay-time checks on top of
''' AttendShift validation. All three WorkedShift constructors pass their arguments unchanged to
''' AttendShift, so field storage and reader loading stay in the base class. IsValid starts from the
''' base result, then checks that both pay times are set, that start is strictly before end, and
''' that the pay range is at most one day. Each failed check appends an error event to
''' ValidationErrors and sets the result to False.
''' </summary>
Public Class ShiftHoursAllocatedException
    Inherits Exception
    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
End Class

''' <summary>
''' Adds pay-time checks to the AttendShift validation.
''' </summary>
Public Class WorkedShift
    Inherits AttendShift

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Arguments are forwarded positionally, so their order must stay in step with the matching
    ''' AttendShift constructor.
    ''' </summary>
    Public Sub New(ByVal attendShiftID As Long, _
    ByVal employeeID As Long, _
    ByVal employeeName As String, _
    ByVal startTime As Date, _
    ByVal endTime As Date, _
    ByVal active As Integer, _
    ByVal source As String, _
    ByVal sourceID As String, _
    ByVal rostStartTime As Date, _
    ByVal rostEndTime As Date, _
    ByVal payStartTime As Date, _
    ByVal payEndTime As Date, _
    ByVal authorised As Integer, _
    ByVal jobID As Long, _
    ByVal payRate As Decimal, _
    ByVal entityID As Long, _
    ByVal isSalesRelated As Boolean, _
    ByVal salary As Decimal, _
    ByVal lastConfirmed As Date, _
    ByVal updated As Integer, _
    ByVal logged As Integer, _
    ByVal info As String, _
    ByVal calculatePayroll As Boolean, _
    ByVal editedPunchReasonID As Integer)
        MyBase.New(attendShiftID, _
        employeeID, _
        employeeName, _
        startTime, _
        endTime, _
        active, _
        source, _
        sourceID, _
        rostStartTime, _
        rostEndTime, _
        payStartTime, _
        payEndTime, _
        authorised, _
        jobID, _
        payRate, _
        entityID, _
        isSalesRelated, _
        salary, _
        lastConfirmed, _
        updated, _
        logged, _
        info, _
        calculatePayroll, _
        editedPunchReasonID)
    End Sub

    ''' <summary>
    ''' closeAfterRead defaults to True and is handed to the base constructor, which reads the row.
    ''' </summary>
    Public Sub New(ByVal reader As IDataReader, _
                   Optional ByVal closeAfterRead As Boolean = True)
        MyBase.New(reader, closeAfterRead)
    End Sub

    Public Overrides ReadOnly Property IsValid() As Boolean
        Get
            Dim ret As Boolean = True
            ' Starts from the base result so its errors still count. Every check below runs even
            ' after one fails, so all problems are recorded.
            ret = MyBase.IsValid
            ' If both pay times are unset, they are also equal, so the check at 100 fires too.
            ' That case yields three errors: two null errors and one equality error.
            If Me.PayStartTime = RENVATEC.Utilities.MxConstants.DATETIME_NULL Then
                Me.ValidationErrors.Add( _
                New MxEvent(MxEvent.EventType.ErrorEvent, _
                            "PayStartTime is null"))
                ret = False
            End If
            If Me.PayEndTime = RENVATEC.Utilities.MxConstants.DATETIME_NULL Then
                Me.ValidationErrors.Add( _
                New MxEvent(MxEvent.EventType.ErrorEvent, _
                            "PayEndTime is null"))
                ret = False
            End If
            ' Together with the equality check below, this requires PayStartTime to be strictly
            ' before PayEndTime.
            If Me.PayStartTime > Me.PayEndTime Then
                Me.ValidationErrors.Add( _
                New MxEvent(MxEvent.EventType.ErrorEvent, _
                            "PayStartTime is after PayEndTime"))
                ret = False
            End If
            ' Equality is rejected separately because the greater-than check above lets equal
            ' times through.
            If Me.PayStartTime = Me.PayEndTime Then
                Me.ValidationErrors.Add( _
                New MxEvent(MxEvent.EventType.ErrorEvent, _
                            "PayStartTime is the same as PayEndTime"))
                ret = False
            End If
            ' The length check runs only when neither time equals DATE_NULL.
            If Me.PayEndTime <> RENVATEC.Utilities.MxConstants.DATE_NULL AndAlso Me.PayStartTime <> RENVATEC.Utilities.MxConstants.DATE_NULL Then
                ' A TotalDays of 1.0 (24 hours) passes, and 1.5 (36 hours) fails.
                If Me.PayRange.Difference.TotalDays > 1 Then
                    ' 1S is a Short literal, so the message reads "Shift is greater than 1
                    ' day(s)."
                    Me.ValidationErrors.Add(New MxEvent(MxEvent.EventType.ErrorEvent, String.Format("Shift is greater than {0} day(s).", 1S)))
                    ret = False
                End If
            End If
            ' False when the base validation or any pay-time check failed.
            Return ret
        End Get
    End Property

End Class
