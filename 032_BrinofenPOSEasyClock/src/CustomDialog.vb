Public Class CustomDialog

    ''' <summary>
    ''' If the manager cannot override, the approval button is hidden and only option 2 can be
    ''' picked.
    ''' </summary>
    Public Sub New(ByVal managerCanOverride As Boolean)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        If managerCanOverride = False Then
            btnSeekManagerApproval.Visible = False
        End If
    End Sub

    'When true, indicates that the user chose to clock in as per the scheduled start time
    Private _isClockInAsScheduled As Boolean
    ''' <summary>
    ''' Both flags stay False if the dialog is closed any other way, such as the title bar close
    ''' button, so callers must handle neither being chosen.
    ''' </summary>
    Public Property IsClockInAsScheduled As Boolean
        Get
            Return _isClockInAsScheduled
        End Get
        Set(value As Boolean)
            _isClockInAsScheduled = value
        End Set
    End Property

    'When true, indicates that the user chose to seek the Manager's approval
    Private _isSeekingManagerApproval As Boolean
    Public Property IsSeekingManagerApproval As Boolean
        Get
            Return _isSeekingManagerApproval
        End Get
        Set(value As Boolean)
            _isSeekingManagerApproval = value
        End Set
    End Property

    Private Sub btnClockInAsPerSchedule_Click(sender As Object, e As EventArgs) Handles btnClockInAsPerSchedule.Click
        ' Each button sets its own flag and closes at once, so at most one flag is ever True.
        IsClockInAsScheduled = True
        Me.Close()
    End Sub

    Private Sub btnSeekManagerApproval_Click(sender As Object, e As EventArgs) Handles btnSeekManagerApproval.Click
        IsSeekingManagerApproval = True
        Me.Close()
    End Sub
End Class
