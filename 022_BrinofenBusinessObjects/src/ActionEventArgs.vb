''' <summary>
''' Encapsulates a simple message envelope containing an Brinofen DMPC action
''' </summary>
Public Class ActionEventArgs
    Inherits EventArgs

    ''' <summary>
    ''' AlarmManager reads ActionID, Action and ActionTime from this value. All handlers of one
    ''' event share the same args instance.
    ''' </summary>
    Private _action As DmpcAction

    Public Sub New(ByVal action As DmpcAction)
        MyBase.New()
        _action = action
    End Sub

    Public Property Action() As DmpcAction
        Get
            Return _action
        End Get
        Set(ByVal value As DmpcAction)
            _action = value
        End Set
    End Property

End Class
