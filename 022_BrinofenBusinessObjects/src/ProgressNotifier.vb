''' <summary>
''' Represents a generic mechanism for notifying interested parties about the progress
''' of a long-running task.
''' </summary>
Public Class ProgressNotifier(Of TEvent As ProgressEventArgs)
    Implements IProgressNotifier(Of TEvent)
    Public Event Progressed As EventHandler(Of TEvent)

    Private _state As TEvent
    ''' <summary>
    ''' Raises the event with the current State, which is Nothing if never set. Every handler
    ''' gets the same instance, so a Cancel set by one is visible to the others.
    ''' </summary>
    Public Sub NotifyProgress() Implements IProgressNotifier(Of TEvent).NotifyProgress
        RaiseEvent Progressed(Me, State)
    End Sub

    Public Property State() As TEvent
        Get
            Return _state
        End Get
        Set(ByVal value As TEvent)
            _state = value
        End Set
    End Property
End Class
